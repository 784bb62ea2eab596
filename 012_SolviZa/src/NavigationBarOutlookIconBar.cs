/*
 * Lays out the Outlook-style icon row under the group headers, with a drop-down button at its
 * right end. One header button is kept per visible group, in the bar's visible order, both in a
 * list indexed by visible position and in a map keyed by group. Groups already shown as full
 * headers are skipped. Following groups are fitted left to right until the drop-down's left edge,
 * and the rest appear in the drop-down's menu. Layout places the drop-down at the right edge, then
 * the fitted buttons right-aligned before it, and gives every other button empty bounds.
 * RecreateGroupHeaderButtons must have run for the current visible groups before the fit queries,
 * because they index the list by visible position.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;

namespace SolviZa {
    [ToolboxItem(false)]
    public class NavigationBarOutlookIconBar : Control {
        public readonly NavigationBarOutlookIconBarDropDown DropDown;
        public readonly GroupedNavigationBar GroupedNavigationBar;
        /// <summary>
        /// Position in this list equals the group's visible index, which the fit methods rely on
        /// when they index it directly.
        /// </summary>
        readonly List<NavigationBarOutlookIconBarHeaderButton> items = new List<NavigationBarOutlookIconBarHeaderButton>();
        readonly Dictionary<NavigationBarGroup, NavigationBarOutlookIconBarHeaderButton> groupToButtonMap = new Dictionary<NavigationBarGroup, NavigationBarOutlookIconBarHeaderButton>();

        public NavigationBarOutlookIconBar(GroupedNavigationBar groupedNavigationBar) {
            GroupedNavigationBar = groupedNavigationBar;
            // When the expanded group changes, the pressed look of the group buttons in the
            // drop-down menu is refreshed.
            GroupedNavigationBar.ExpandedGroupChanged += new PropertyChangedEventHandler<NavigationBarGroup>(ExpandedGroupChanged);
            // The drop-down's constructor builds its menu, which asks this bar for the overflow
            // groups; at that moment this DropDown field is still null, and
            // GetCountOfGroupsThatFitInIconsRow returns 0 for that case.
            DropDown = new NavigationBarOutlookIconBarDropDown(GroupedNavigationBar, this);
            SuspendLayout();
            try {
                Controls.Add(DropDown);
                Padding = groupedNavigationBar.PaintManager.GetOutlookIconBarPadding(this);
            } finally {
                // Passing false defers the layout pass to the next layout request.
                ResumeLayout(false);
            }
        }

        void ExpandedGroupChanged(object sender, PropertyChangedEventArgs<NavigationBarGroup> e) {
            if (DropDown != null)
                DropDown.UpdateButtonsPressedState();
        }

        /// <summary>
        /// Throws away all header buttons and makes a new one for each visible group, so the list
        /// and map match the bar's current visible order.
        /// </summary>
        public void RecreateGroupHeaderButtons() {
            SuspendLayout();
            try {
                foreach (NavigationBarOutlookIconBarHeaderButton button in items)
                    Controls.Remove(button);
                items.Clear();
                groupToButtonMap.Clear();
                for (int index = 0; index < GroupedNavigationBar.VisibleGroupCount; index++) {
                    NavigationBarGroup group = GroupedNavigationBar.GetVisibleGroupByIndex(index);
                    var button = new NavigationBarOutlookIconBarHeaderButton(GroupedNavigationBar, this, group);
                    items.Add(button);
                    // Dictionary.Add throws if the same group appeared twice among the visible
                    // groups.
                    groupToButtonMap.Add(group, button);
                    Controls.Add(button);
                }
            } finally {
                // ResumeLayout(true) lays the new buttons out at once, and Refresh repaints the
                // whole bar, even if creating a button failed.
                ResumeLayout(true);
                GroupedNavigationBar.Refresh();
            }
        }

        protected override void OnSizeChanged(EventArgs e) {
            base.OnSizeChanged(e);
            // A new width changes how many icons fit, so the menu's overflow section is rebuilt;
            // false keeps the existing standard menu items.
            DropDown.RebuildPopupMenu(false);
        }

        NavigationBarOutlookIconBarHeaderButton GetButtonByGroup(NavigationBarGroup group) {
            // The indexer throws KeyNotFoundException for a group that has no button, such as a
            // hidden group.
            return groupToButtonMap[group];
        }

        /// <summary>
        /// The size combines the drop-down's size (when it is shown), a height of at least the
        /// tallest icon button, and, unless minimized, room for the widest icon. Example: drop-down
        /// 20x18 and largest button 24x22 give 44x22.
        /// </summary>
        public override Size GetPreferredSize(Size proposedSize) {
            Size preferredSize = Size.Empty;
            if (GroupedNavigationBar.OutlookIconBarDropDownVisible) {
                preferredSize = DropDown.GetPreferredSize(Size.Empty);
            }
            int imageHeight = GetMaxSmallImageHeight();
            if (preferredSize.Height < imageHeight)
                preferredSize.Height = imageHeight;
            if (!GroupedNavigationBar.Minimized)
                preferredSize.Width += GetMaxSmallImageWidth();
            return preferredSize;
        }

        /// <summary>
        /// Returns the overflow groups, those after the full headers and the fitted icons. Example:
        /// 6 visible groups, 2 headers and 3 fitted icons leave only index 5.
        /// </summary>
        public List<NavigationBarGroup> GetGroupsThatDontFitInIconsRow() {
            int fittedItemsCount = GetCountOfGroupsThatFitInIconsRow();
            var groups = new List<NavigationBarGroup>();
            for (int index = GroupedNavigationBar.VisibleOutlookGroupHeadersCount + fittedItemsCount; index < GroupedNavigationBar.VisibleGroupCount; index++) {
                NavigationBarOutlookIconBarHeaderButton button = items[index];
                groups.Add(button.Group);
            }
            return groups;
        }

        /// <summary>
        /// Returns the groups at visible indices from the header count up to header count plus
        /// fitted count, minus one.
        /// </summary>
        public List<NavigationBarGroup> GetGroupsThatFitInIconsRow() {
            int fittedItemsCount = GetCountOfGroupsThatFitInIconsRow();
            var groups = new List<NavigationBarGroup>();
            for (int index = GroupedNavigationBar.VisibleOutlookGroupHeadersCount; 
                index < GroupedNavigationBar.VisibleOutlookGroupHeadersCount + fittedItemsCount; index++) {
                NavigationBarOutlookIconBarHeaderButton button = items[index];
                groups.Add(button.Group);
            }
            return groups;
        }

        /// <summary>
        /// Greedily adds button widths from the first group after the full headers and stops at the
        /// first that would pass the limit, so a narrower button after it is never tried. Returns 0
        /// when minimized.
        /// </summary>
        public int GetCountOfGroupsThatFitInIconsRow() {
            if (DropDown == null)
                return 0;
            if (DropDown.GroupedNavigationBar.Minimized) {
                return 0;
            }
            Rectangle bounds = DisplayRectangle;
            GroupedNavigationBar groupedNavigationBar = GroupedNavigationBar;
            // The limit is the drop-down's left edge when it is shown, else the right of the
            // display area. Example: left 4, limit 180 and 30-pixel buttons fit 5, since the sixth
            // would reach 184.
            int firstItemLeft = groupedNavigationBar.OutlookIconBarDropDownVisible ? DropDown.Bounds.Left : bounds.Right;
            int count = 0;
            int width = bounds.Left;
            // Every visible group is looked up in items by index, so items must already hold one
            // button per visible group.
            for (int index = groupedNavigationBar.VisibleOutlookGroupHeadersCount; index < groupedNavigationBar.VisibleGroupCount; index++) {
                NavigationBarOutlookIconBarHeaderButton button = items[index];
                Size preferredSize = button.GetPreferredSize(Size.Empty);
                if (width + preferredSize.Width > firstItemLeft)
                    break;
                width += preferredSize.Width;
                count++;
            }
            return count;
        }

        protected override void OnLayout(LayoutEventArgs levent) {
            // Outside Outlook mode nothing is placed and the children keep their previous bounds.
            if (GroupedNavigationBar.BehaviorMode != GroupedNavigationBarBehaviorMode.Outlook)
                return;

            Rectangle bounds = DisplayRectangle;
            Size preferredSize;
            Rectangle itemBounds;

            // right moves leftward as each item is placed, so later items sit to the left of
            // earlier ones.
            int right = bounds.Right;
            if (GroupedNavigationBar.OutlookIconBarDropDownVisible) {
                preferredSize = DropDown.GetPreferredSize(Size.Empty);
                itemBounds = new Rectangle(right - preferredSize.Width, bounds.Top, preferredSize.Width, bounds.Height);
                DropDown.Bounds = itemBounds;
                right -= preferredSize.Width;
            }
            else
                DropDown.Bounds = Rectangle.Empty;

            if (!GroupedNavigationBar.Minimized) {
                List<NavigationBarGroup> fittedGroups = GetGroupsThatFitInIconsRow();
                // Walking the fitted groups from last to first while moving leftward leaves them
                // in visible order, left to right, right-aligned against the drop-down.
                for (int index = fittedGroups.Count - 1; index >= 0; index--) {
                    NavigationBarGroup group = fittedGroups[index];
                    NavigationBarOutlookIconBarHeaderButton button = GetButtonByGroup(group);
                    preferredSize = button.GetPreferredSize(Size.Empty);
                    itemBounds = new Rectangle(right - preferredSize.Width, bounds.Top, preferredSize.Width, bounds.Height);
                    button.Bounds = itemBounds;
                    right -= preferredSize.Width;
                }
                // Buttons that did not fit get empty bounds. When minimized this step is skipped
                // and the buttons keep their last bounds.
                foreach (NavigationBarOutlookIconBarHeaderButton button in items) {
                    if (!fittedGroups.Contains(button.Group))
                        button.Bounds = Rectangle.Empty;
                }
            }
        }

        protected override void PaintBackground(PaintEventArgs e) {
            PaintStandardBackground(e);
            GroupedNavigationBar.PaintManager.PaintOutlookIconBarBackground(this, e.Graphics);
        }

        /// <summary>
        /// A button is its scaled icon plus the paint manager's padding; a group with no icon gets
        /// an empty size.
        /// </summary>
        internal Size GetButtonSize(NavigationBarGroup group) {
            var padding = GroupedNavigationBar.PaintManager.GetOutlookIconBarHeaderButtonPadding(this);
            Image image = GetButtonIconImage(group);
            if (image != null)
                return ContentScale.ScaleImageSize(image.Size) + padding.Size;
            else
                return Size.Empty;
        }

        /// <summary>
        /// Runs over all groups, not only visible ones, so hidden groups also count toward the
        /// maximum. GetMaxSmallImageWidth does the same for width.
        /// </summary>
        internal int GetMaxSmallImageHeight() {
            int height = 0;
            foreach (NavigationBarGroup group in GroupedNavigationBar.Groups) {
                int currentHeight = GetButtonSize(group).Height;
                if (height < currentHeight)
                    height = currentHeight;
            }
            return height;
        }

        internal int GetMaxSmallImageWidth() {
            int width = 0;
            foreach (NavigationBarGroup group in GroupedNavigationBar.Groups) {
                int currentWidth = GetButtonSize(group).Width;
                if (width < currentWidth)
                    width = currentWidth;
            }
            return width;
        }

        /// <summary>
        /// Returns the large image when UseLargeGroupHeaderImage is set, even if that image is
        /// null; a null result gives an empty button size and nothing is painted.
        /// </summary>
        internal Image GetButtonIconImage(NavigationBarGroup group) {
            Image result = group.SmallImage;
            if (UseLargeGroupHeaderImage)
                result = group.LargeImage;
            return result;
        }

        /// <summary>
        /// True only in the large-images-on-active-buttons mode and when the bar does not force
        /// small images in this row.
        /// </summary>
        public bool UseLargeGroupHeaderImage {
            get { return GroupedNavigationBar.GroupHeaderImageMode == GroupedNavigationBarGroupHeaderImageMode.LargeImagesOnActiveGroupButtons 
                && !GroupedNavigationBar.DisplayOnlySmallImagesInOutlookIconBar; }
        }
    }
}
