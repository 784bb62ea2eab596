/*
 * Forwards paint, layout and measure calls to the manager returned by
 * GroupedNavigationBar.NavigationBarPaintManagerFactory.GroupedNavigationBarPaintManager. That
 * property is read again on every call, so the calls reach whichever manager it returns at that
 * moment. The class keeps no state of its own, and its parameterless constructor does nothing.
 */
namespace SolviZa
{
	using System.Drawing;

	public class GroupedNavigationBarDefaultPaintManager
	{
		public GroupedNavigationBarDefaultPaintManager()
		{
		}

		public void PaintGroupHeaderBackground(NavigationBarGroupHeader header, Graphics g)
		{
			GroupedNavigationBar.NavigationBarPaintManagerFactory.GroupedNavigationBarPaintManager.
			  PaintGroupHeaderBackground(header, g);
		}

		public void PaintGroupHeaderForeground(NavigationBarGroupHeader header, Graphics g)
		{
			GroupedNavigationBar.NavigationBarPaintManagerFactory.GroupedNavigationBarPaintManager.
			  PaintGroupHeaderForeground(header, g);
		}

		public void PaintGroupHeaderExpandButton(NavigationBarGroupHeaderExpandButton button, Graphics g)
		{
			GroupedNavigationBar.NavigationBarPaintManagerFactory.GroupedNavigationBarPaintManager.
			  PaintGroupHeaderExpandButton(button, g);
		}

		public void LayoutGroupHeaderExpandButton(NavigationBarGroupHeader header, NavigationBarGroupHeaderExpandButton button)
		{
			GroupedNavigationBar.NavigationBarPaintManagerFactory.GroupedNavigationBarPaintManager.
			  LayoutGroupHeaderExpandButton(header, button);
		}

		/// <summary>
		/// Unlike the other methods, this one does not forward to the shared manager. It returns a
		/// zero-by-zero size for any button.
		/// </summary>
		public Size MeasureGroupHeaderExpandButton(NavigationBarGroupHeaderExpandButton button)
		{
			return new Size();
		}

		public Size MeasureGroupHeader(NavigationBarGroupHeader item)
		{
			// The header size comes straight from the shared manager's MeasureGroupHeader.
			return GroupedNavigationBar.NavigationBarPaintManagerFactory.GroupedNavigationBarPaintManager.
			  MeasureGroupHeader(item);
		}

		public void PaintNavigationBarBackground(GroupedNavigationBar control, Graphics g)
		{
			GroupedNavigationBar.NavigationBarPaintManagerFactory.GroupedNavigationBarPaintManager.
			  PaintNavigationBarBackground(control, g);
		}

		public void PaintNavigationBarForeground(GroupedNavigationBar control, Graphics g)
		{
			GroupedNavigationBar.NavigationBarPaintManagerFactory.GroupedNavigationBarPaintManager.
			  PaintNavigationBarForeground(control, g);
		}
	}
}
