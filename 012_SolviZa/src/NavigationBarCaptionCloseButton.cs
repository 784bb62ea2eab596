/*
 * Provides the close button of the navigation bar caption. A left mouse press on an enabled button
 * calls the owning GroupedNavigationBar's close-button click handling, and the bar's PaintManager
 * supplies the button's size and both paint layers.
 */
using System.Drawing;
using System.Windows.Forms;

namespace SolviZa
{
    /// <exclude/>
	public class NavigationBarCaptionCloseButton : Control
	{
        #region Construction
		public readonly GroupedNavigationBar GroupedNavigationBar;

		public NavigationBarCaptionCloseButton(GroupedNavigationBar groupedNavigationBar)
		{
			GroupedNavigationBar = groupedNavigationBar;
		}
		#endregion

		#region Behavior
        protected override void OnMouseDown(MouseEventArgs e)
		{
			// Acts on press rather than release, and ignores other mouse buttons and a disabled
			// control.
			if (!Enabled || e.Button != MouseButtons.Left)
				return;

		    GroupedNavigationBar.InvokeOnCloseButtonClick();
		}
        #endregion

        #region Drawing
        /// <exclude/>
        protected override void OnPaintForeground(PaintEventArgs e)
        {
            GroupedNavigationBar.PaintManager.PaintNavigationBarCloseButtonForeground(this, e.Graphics);
        }

		/// <exclude/> 
		public override Size GetPreferredSize(System.Drawing.Size proposedSize)
		{
            // proposedSize is ignored: the size is whatever the PaintManager measures with a
            // temporary Graphics, which is disposed afterwards.
            using (var g = CreateGraphics())
            {
                return GroupedNavigationBar.PaintManager.MeasureNavigationBarCloseButton(this, g);
            }
		}

        /// <exclude/>
        protected override void PaintBackground(PaintEventArgs e)
		{
			PaintStandardBackground(e);

		    GroupedNavigationBar.PaintManager.PaintNavigationBarCloseButtonBackground(this, e.Graphics);
        }
        #endregion Drawing
    }
}
