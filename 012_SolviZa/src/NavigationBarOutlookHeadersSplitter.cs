/*
 * A thin strip that lets the user drag with the left mouse button to change how many Outlook-style
 * group headers the owning navigation bar shows as full rows. Pressing captures the mouse and
 * releasing frees it. While captured, each move turns the cursor's distance above the bottom of
 * the header area into a proposed height, and the bar converts that height into a header count.
 * The strip's height comes from the paint manager; its width is left to the parent.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace SolviZa {
    [ToolboxItem(false)]
    public class NavigationBarOutlookHeadersSplitter : Control {
        public readonly GroupedNavigationBar GroupedNavigationBar;

        public NavigationBarOutlookHeadersSplitter(GroupedNavigationBar groupedNavigationBar)
        {
            GroupedNavigationBar = groupedNavigationBar;
            Cursor = Cursors.SizeNS;
        }

        public override Size GetPreferredSize(Size proposedSize) {
            // A width of zero means the strip asks for no width of its own, only the height the
            // paint manager measures.
            return new Size(0, GroupedNavigationBar.PaintManager.MeasureOutlookHeadersSplitterHeight(GroupedNavigationBar));
        }

        protected override void PaintBackground(PaintEventArgs e) {
            PaintStandardBackground(e);
            GroupedNavigationBar.PaintManager.PaintOutlookHeadersSplitter(this, e.Graphics);
        }

        protected override void OnMouseDown(MouseEventArgs e) {
            if (!Enabled || e.Button != MouseButtons.Left)
                return;
            // Capture keeps mouse moves coming to the strip even after the cursor leaves it, which
            // OnMouseMove depends on.
            base.Capture = true;
        }

        protected override void OnMouseUp(MouseEventArgs e) {
            if (!Enabled || e.Button != MouseButtons.Left)
                return;
            base.Capture = false;
        }

        protected override void OnMouseMove(MouseEventArgs e) {
            if (Enabled && base.Capture) {
                // Cursor.Position is in screen coordinates, so it is mapped into the bar's client
                // space before subtracting. Example: header bottom at 300 and cursor at Y 180 give
                // a hint of 120, and the bar picks the header count that fits 120 pixels; dragging
                // below the bottom gives a negative hint.
                int headersHeightHint = GroupedNavigationBar.GetOutlookGroupHeadersBottom() - GroupedNavigationBar.PointToClient(Cursor.Position).Y;
                GroupedNavigationBar.VisibleOutlookGroupHeadersCount = GroupedNavigationBar.GetVisibleOutlookGroupHeadersCountByProposedHeadersHeight(headersHeightHint);
            }
        }
    }
}
