/*
 * Provides the buttons of the Outlook-style popup menu and a drag handle that resizes the
 * minimized content popup. The plain menu button forwards its fixed action to its drop-down on
 * click. The two toggle buttons store no pressed state: one is pressed while the bar's expanded
 * group is its group, the other mirrors its group's visibility. The resizer records the cursor and
 * popup size on left-button down, sets a new popup width on each mouse move while captured, and
 * ends the drag on button up.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;

namespace SolviZa
{
    [ToolboxItem(false)]
    public class NavigationBarOutlookPopupMenuButton : Button
    {
        public readonly NavigationBarOutlookIconBarDropDown ParentDropDown;
        public readonly NavigationBarOutlookIconBarDropDown.PopupMenuButtonAction Action;

        /// <summary>
        /// Only the Normal-state small image is set; other button states get no image here.
        /// </summary>
        public NavigationBarOutlookPopupMenuButton(NavigationBarOutlookIconBarDropDown parentDropDown, NavigationBarOutlookIconBarDropDown.PopupMenuButtonAction action, string text, Image image)
        {
            ParentDropDown = parentDropDown;
            Action = action;
            Text = text;
            SmallImages.SetImage(ButtonState.Normal, image);
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            // The action is forwarded only after base click handling has run.
            ParentDropDown.ReflectPopupMenuButtonAction(Action);
        }
    }

    [ToolboxItem(false)]
    public class NavigationBarOutlookPopupMenuGroupHeaderButton : ToggleButton
    {
        public readonly GroupedNavigationBar GroupedNavigationBar;
        public readonly NavigationBarGroup Group;

        public NavigationBarOutlookPopupMenuGroupHeaderButton(GroupedNavigationBar groupedNavigationBar, NavigationBarGroup group)
        {
            GroupedNavigationBar = groupedNavigationBar;
            Group = group;
            this.Text = group.Title;
            if (group.SmallImage != null)
                SmallImages.SetImage(ButtonState.Normal, group.SmallImage);
        }

        /// <summary>
        /// Pressed is computed from the bar on every read. Setting false does nothing, so a header
        /// is unpressed only when another group becomes the expanded group.
        /// </summary>
        public override bool Pressed
        {
            get { return object.ReferenceEquals(GroupedNavigationBar.ExpandedGroup, Group); }
            set 
            {
                if (value)
                {
                    GroupedNavigationBar.ExpandedGroup = Group;
                }
            }
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);

            GroupedNavigationBar.ExpandedGroup = Group;
            // The popup opens only if the group is expanded after the assignment above and the bar
            // is minimized. Group.GroupedNavigationBar is used here rather than the constructor's
            // bar field.
            if (Group.Expanded && Group.GroupedNavigationBar.Minimized)
                Group.GroupedNavigationBar.IsOutlookMinimizedContentPopupOpen = true;
        }
    }

    [ToolboxItem(false)]
    public class NavigationBarOutlookPopupMenuGroupVisibleButton : ToggleButton
    {
        public readonly GroupedNavigationBar GroupedNavigationBar;
        public readonly NavigationBarGroup Group;

        public NavigationBarOutlookPopupMenuGroupVisibleButton(GroupedNavigationBar groupedNavigationBar, NavigationBarGroup group)
        {
            GroupedNavigationBar = groupedNavigationBar;
            Group = group;
            if (group.SmallImage != null)
                SmallImages.SetImage(ButtonState.Normal, group.SmallImage);
        }

        /// <summary>
        /// Pressed has no stored value, so the button always reflects the group's current Visible
        /// flag.
        /// </summary>
        public override bool Pressed
        {
            get { return Group.Visible; }
            set { Group.Visible = value; }
        }

        /// <summary>
        /// Text always follows the group title and assigned values are ignored. The null check
        /// covers reads that happen before the constructor assigns Group.
        /// </summary>
        public override string Text
        {
            get
            {
                if (Group == null)
                    return string.Empty;

                return Group.Title;
            }
            set { }
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);

            // Visibility is flipped directly here, not through the Pressed setter.
            Group.Visible = !Group.Visible;
        }
    }

    public class NavigationBarOutlookMinimizedContentPopupHResizer : Control
    {
        public readonly NavigationBarOutlookMinimizedContentDropDown DropDown;
        public readonly NavigationBarOutlookMinimizedContentPopupChildControl PopupChildControl;

        public NavigationBarOutlookMinimizedContentPopupHResizer(NavigationBarOutlookMinimizedContentDropDown dropDown, NavigationBarOutlookMinimizedContentPopupChildControl popupChildControl)
        {
            DropDown = dropDown;
            PopupChildControl = popupChildControl;
            Cursor = Cursors.SizeWE;
        }

        /// <summary>
        /// Only the width comes from the paint manager; the height of 0 leaves the height to the
        /// surrounding layout.
        /// </summary>
        public override Size GetPreferredSize(Size proposedSize)
        {
            using (Graphics g = CreateGraphics())
            {
                return new Size(DropDown.GroupedNavigationBar.PaintManager.MeasureNavigationBarMinimizedContentPopupHResizerWidth(this, g), 0);
            }
        }

        protected override void PaintBackground(PaintEventArgs e)
        {
            base.PaintStandardBackground(e);
        }

        /// <summary>
        /// These hold the drag start: the cursor's screen position and the popup size at mouse
        /// down.
        /// </summary>
        private Point MouseDownPosition;
        private Size ActualSize;

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);

            if (!Enabled)
                return;

            if (e.Button != MouseButtons.Left)
            {
                Capture = false;
                return;
            }

            // Capture keeps mouse moves arriving while the cursor is outside the handle. Each move
            // measures from these start values, so deltas do not build up.
            Capture = true;
            MouseDownPosition = Cursor.Position;
            ActualSize = PopupChildControl.Popup.ActualBounds.Size;
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);

            if ((!Enabled) || (!Capture))
                return;

            Point currentPosition = Cursor.Position;
            int moveDeltaWidth = currentPosition.X - MouseDownPosition.X;
            // In right-to-left layout, dragging left (negative delta) must widen the popup, so the
            // sign is flipped.
            if (RightToLeft == RightToLeft.Yes)
                moveDeltaWidth = -moveDeltaWidth;

            Rectangle popupBounds = PopupChildControl.Popup.ActualBounds;
            Rectangle screenArea = Screen.FromRectangle(popupBounds).WorkingArea;
            int newWidth = ActualSize.Width + moveDeltaWidth;
            Rectangle newPopupBounds = new Rectangle(popupBounds.Location, new Size(newWidth, ActualSize.Height));
            // The width is clamped so the popup stays inside the screen's working area. Example:
            // start width 200, popup X 1700, working-area right 1920; a drag of +100 gives 300,
            // right edge 2000 > 1920, so the width becomes 1920 - 1700 = 220.
            if (RightToLeft == RightToLeft.No)
            {
                if (newPopupBounds.Right > screenArea.Right)
                    newWidth = screenArea.Right - newPopupBounds.X;
            }
            else
            {
                // In right-to-left layout, the width is limited to the distance from the working
                // area's left edge to the popup's right edge.
                if (newPopupBounds.Left < screenArea.Left)
                    newWidth = newPopupBounds.Right - screenArea.Left;
            }

            // The new width is applied through UserDefinedWidth, and the relayout makes it take
            // effect.
            PopupChildControl.UserDefinedWidth = newWidth;
            PassPaintMessages();
            PopupChildControl.PerformLayout();
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);

            if ((!Enabled) || (e.Button != MouseButtons.Left))
                return;

            // Releasing capture ends the drag, because OnMouseMove returns early when Capture is
            // false.
            Capture = false;
            MouseDownPosition = Point.Empty;
        }
    }
}
