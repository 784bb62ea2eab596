/*
 * Provides a control whose preferred height and painting both come from the owning
 * GroupedNavigationBar's PaintManager.
 */
using System.Windows.Forms;
using System.Drawing;

namespace SolviZa
{
    /// <exclude/> 
    public class NavigationBarGroupHeaderUpperBorderLine : Control
    {
        #region Construction
        public readonly GroupedNavigationBar GroupedNavigationBar;

        public NavigationBarGroupHeaderUpperBorderLine(GroupedNavigationBar groupedNavigationBar)
        {
            GroupedNavigationBar = groupedNavigationBar;
        }
        #endregion Construction

        /// <exclude/> 
        public override Size GetPreferredSize(System.Drawing.Size proposedSize)
        {
            // Preferred width is 0 and proposedSize is ignored, so only the height carries
            // information for whoever lays this control out.
            return new Size(0, GroupedNavigationBar.PaintManager.MeasureGroupHeaderUpperBorderLineHeight(GroupedNavigationBar));
        }

        /// <exclude/>
        protected override void PaintBackground(PaintEventArgs e)
        {
            // Unlike the caption and header controls, this one does not call
            // PaintStandardBackground first, so the PaintManager alone draws the background.
            GroupedNavigationBar.PaintManager.PaintGroupHeaderUpperBorderLine(this, e.Graphics);
        }
    }
}
