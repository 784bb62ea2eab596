/*
 * A control that hands its layout to the owning bar: every layout pass calls
 * GroupedNavigationBar.LayoutContentInNormalMode. It supports a transparent back color and flips
 * its content in right-to-left mode.
 */
namespace SolviZa
{
	using System.Windows.Forms;

	public class GroupedNavigationBarNormalModeContentContainer : Control
	{
		public readonly GroupedNavigationBar GroupedNavigationBar;

		public GroupedNavigationBarNormalModeContentContainer(GroupedNavigationBar groupedNavigationBar)
		{
			GroupedNavigationBar = groupedNavigationBar;
			SetStyle(ControlStyles.SupportsTransparentBackColor, true);
		}

		protected internal override bool FlipContentInRtlMode
		{
			get { return true; }
		}

		/// <summary>
		/// The base OnLayout is not called, so the bar's method does all of the layout.
		/// </summary>
		protected override void OnLayout(LayoutEventArgs levent)
		{
			GroupedNavigationBar.LayoutContentInNormalMode();
		}
	}
}
