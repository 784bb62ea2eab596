/*
 * The surface inside the minimized-content popup. Layout takes the client area minus the paint
 * manager's padding, reserves a strip on the right for the resizer, and gives the rest to the
 * content control. The preferred width is a user-defined width stored on the bar, or else the
 * content's group width, plus the resizer width and padding; the height follows the drop-down's
 * height.
 */
using System.Drawing;
using System.Windows.Forms;

namespace SolviZa {
    public class NavigationBarOutlookMinimizedContentPopupChildControl : Control {
        public readonly NavigationBarOutlookMinimizedContentDropDown DropDown;
        public readonly NavigationBarOutlookMinimizedContentPopup Popup;
        NavigationBarOutlookMinimizedContentPopupHResizer hResizer;
        System.Windows.Forms.Control contentControl;

        public NavigationBarOutlookMinimizedContentPopupChildControl(NavigationBarOutlookMinimizedContentDropDown dropDown, NavigationBarOutlookMinimizedContentPopup popup) {
            DropDown = dropDown;
            Popup = popup;
            AutoSize = true;
        }

        protected internal override bool FlipContentInRtlMode {
            get {
                return true;
            }
        }

        public NavigationBarOutlookMinimizedContentPopupHResizer HResizer {
            get {
                return hResizer;
            }
            set {
                // Setting the same resizer again is a no-op; otherwise the old one is removed from
                // Controls before the new one is added.
                if (hResizer == value)
                    return;
                if (hResizer != null)
                    Controls.Remove(hResizer);
                hResizer = value;
                if (hResizer != null)
                    Controls.Add(hResizer);
            }
        }

        public System.Windows.Forms.Control ContentControl {
            get {
                return contentControl;
            }
            set {
                if (contentControl == value)
                    return;
                // Suspending layout makes the remove and add cause a single layout pass.
                SuspendLayout();
                if (contentControl != null)
                    Controls.Remove(contentControl);
                contentControl = value;
                if (contentControl != null)
                    Controls.Add(contentControl);
                ResumeLayout();
            }
        }

        protected override void OnLayout(LayoutEventArgs levent) {
            Rectangle displayRectangle = ClientRectangle;
            Padding padding;
            // A Graphics is created only for the padding measurement and disposed right after.
            using (var graphics = CreateGraphics()) {
                padding = Popup.DropDown.GroupedNavigationBar.PaintManager.GetNavigationBarMinimizedContentPopupChildControlPadding(this, graphics);
            }
            displayRectangle.X += padding.Left;
            displayRectangle.Y += padding.Top;
            displayRectangle.Width -= padding.Horizontal;
            displayRectangle.Height -= padding.Vertical;
            if (hResizer != null) {
                int preferredWidth = hResizer.PreferredSize.Width;
                // Example: 200 pixels wide after padding and a 6-pixel resizer put the resizer at
                // the right 6 pixels and leave 194 for the content.
                hResizer.Bounds = new Rectangle(displayRectangle.Right - preferredWidth, displayRectangle.Top, preferredWidth, displayRectangle.Height);
                displayRectangle.Width -= preferredWidth;
            }
            if (contentControl != null)
                contentControl.Bounds = displayRectangle;
            base.OnLayout(levent);
        }

        /// <summary>
        /// Stored on the bar, so the width is shared with it; null means no user width has been
        /// set.
        /// </summary>
        public int? UserDefinedWidth {
            get { return DropDown.GroupedNavigationBar.OutlookMinimizedContentPopupUserDefinedWidth; }
            set { DropDown.GroupedNavigationBar.OutlookMinimizedContentPopupUserDefinedWidth = value; }
        }

        /// <summary>
        /// Example: no user width, content width 180, a 6-pixel resizer and 2-pixel padding on
        /// every side give width 190 and height DropDown.Height plus 4.
        /// </summary>
        public override Size GetPreferredSize(Size proposedSize) {
            int width = 0;
            if (UserDefinedWidth == null) {
                if (contentControl != null) {
                    // The group is found from the current content control, and its content size
                    // gives the width.
                    Size groupSize = DropDown.GroupedNavigationBar.GetGroupContentControlSize(DropDown.GroupedNavigationBar.GetGroupByContentControl(contentControl));
                    width = groupSize.Width;
                }
            } 
            else
                width = UserDefinedWidth.Value;
            if (hResizer != null)
                width += hResizer.PreferredSize.Width;
            using (Graphics graphics = CreateGraphics()) {
                Padding padding = Popup.DropDown.GroupedNavigationBar.PaintManager.GetNavigationBarMinimizedContentPopupChildControlPadding(this, graphics);
                return new Size(width, DropDown.Height) + padding.Size;
            }
        }

        protected override void PaintBackground(PaintEventArgs e) {
            PaintStandardBackground(e);
            Popup.DropDown.GroupedNavigationBar.PaintManager.PaintNavigationBarMinimizedContentPopupChildControlBackground(this, e.Graphics);
        }
    }
}
