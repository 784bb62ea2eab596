/*
 * Provides the caption button that both minimizes and restores the owning GroupedNavigationBar. A
 * left press on an enabled button picks the action from the bar's current Minimized state, and the
 * bar's PaintManager supplies the button's size and painting.
 */
using System.Drawing;
using System.Windows.Forms;

namespace SolviZa
{
    /// <exclude/>
	public class NavigationBarCaptionMinimizeButton : Control
	{
        #region Construction
		public readonly GroupedNavigationBar GroupedNavigationBar;

		public NavigationBarCaptionMinimizeButton(GroupedNavigationBar groupedNavigationBar)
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

			// The action is chosen at press time: a minimized bar gets the restore handling and
			// any other bar gets the minimize handling.
			if (GroupedNavigationBar.Minimized)
				GroupedNavigationBar.InvokeOnRestoreButtonClick();
			else
				GroupedNavigationBar.InvokeOnMinimizeButtonClick();
		}
        #endregion

        #region Drawing
        /// <exclude/>
        protected override void OnPaintForeground(PaintEventArgs e)
        {
            GroupedNavigationBar.PaintManager.PaintNavigationBarMinimizeButtonForeground(this, e.Graphics);
        }

		/// <exclude/> 
		public override Size GetPreferredSize(System.Drawing.Size proposedSize)
		{
            // proposedSize is ignored, and the PaintManager's measurement is taken with a
            // temporary Graphics that is disposed afterwards.
            using (var g = CreateGraphics())
            {
                return GroupedNavigationBar.PaintManager.MeasureNavigationBarMinimizeButton(this, g);
            }
		}

        /// <exclude/>
        protected override void PaintBackground(PaintEventArgs e)
		{
			PaintStandardBackground(e);

		    GroupedNavigationBar.PaintManager.PaintNavigationBarMinimizeButtonBackground(this, e.Graphics);
        }
        #endregion Drawing
    }
}
