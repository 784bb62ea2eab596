/*
 * A drop-down button at the right end of the icon row whose popup menu holds show more and show
 * fewer commands, a nested add-or-remove submenu with one toggle per group, custom items from the
 * bar, and, after a separator, one header button for each visible group that did not fit in the
 * icon row. The bar's visibility events turn the standard items on and off, and the icon bar
 * rebuilds the menu whenever it is resized. Show more and show fewer clicks are passed back to the
 * bar through ReflectPopupMenuButtonAction.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace SolviZa {
    [ToolboxItem(false)]
    public class NavigationBarOutlookIconBarDropDown : DropDown {
        public enum PopupMenuButtonAction {
            ShowMoreButtons,
            ShowFewerButtons
        }
        public readonly NavigationBarOutlookIconBar IconBar;
        /// <summary>
        /// Kept so UpdateShowOrHideButtonsState can refresh each group toggle without searching the
        /// submenu.
        /// </summary>
        readonly List<NavigationBarOutlookPopupMenuGroupVisibleButton> showOrHideButtons = new List<NavigationBarOutlookPopupMenuGroupVisibleButton>();
        NavigationBarOutlookPopupMenuButton showMoreButton;
        NavigationBarOutlookPopupMenuButton showFewerButton;
        /// <summary>
        /// The header buttons of overflow groups currently in the menu, refreshed by
        /// UpdateButtonsPressedState.
        /// </summary>
        readonly List<NavigationBarOutlookPopupMenuGroupHeaderButton> groupHeaderButtons = new List<NavigationBarOutlookPopupMenuGroupHeaderButton>();
        DropDown showOrHideButtonsDropDown;
        PopupMenu showOrHideButtonsPopupMenu;
        public readonly PopupMenu PopupMenu;
        public readonly GroupedNavigationBar GroupedNavigationBar;


        public NavigationBarOutlookIconBarDropDown(GroupedNavigationBar groupedNavigationBar, NavigationBarOutlookIconBar iconBar) {
            GroupedNavigationBar = groupedNavigationBar;
            IconBar = iconBar;
            GroupedNavigationBar.ShowMoreButtonsItemVisibleChanged += new EventHandler(groupedNavigationBar_ShowMoreButtonsItemVisibleChanged);
            GroupedNavigationBar.ShowFewerButtonsItemVisibleChanged += new EventHandler(groupedNavigationBar_ShowFewerButtonsItemVisibleChanged);
            GroupedNavigationBar.AddOrRemoveButtonsItemVisibleChanged += new EventHandler(groupedNavigationBar_AddOrRemoveButtonsItemVisibleChanged);

            PopupPlacementMode = PopupPlacementMode.BelowToLeft;
            // PopupMenu must exist before RebuildPopupMenu clears it. The first build must pass
            // true, since the standard items are only created there.
            Popup = PopupMenu = new PopupMenu(this);
            RebuildPopupMenu(true);
            AutoSize = true;
        }

        public override Size GetPreferredSize(Size proposedSize) {
            // A Graphics is created only for the paint manager's measurement and disposed
            // afterward.
            using (Graphics graphics = CreateGraphics()) {
                return GroupedNavigationBar.PaintManager.MeasureNavigationBarOutlookIconBarDropDown(this, graphics);
            }
        }

        protected override void PaintBackground(PaintEventArgs e) {
            PaintStandardBackground(e);
            GroupedNavigationBar.PaintManager.PaintNavigationBarOutlookIconBarDropDownBackground(this, e.Graphics);
        }

        protected override void OnPaintForeground(PaintEventArgs e) {
            GroupedNavigationBar.PaintManager.PaintNavigationBarOutlookIconBarDropDownForeground(this, e.Graphics);
        }

        void groupedNavigationBar_ShowMoreButtonsItemVisibleChanged(object sender, EventArgs e) {
            // The null check covers events that arrive before the standard buttons are created.
            if (showMoreButton != null)
                showMoreButton.Visible = GroupedNavigationBar.ShowMoreButtonsItemVisible;
        }

        void groupedNavigationBar_ShowFewerButtonsItemVisibleChanged(object sender, EventArgs e) {
            if (showFewerButton != null)
                showFewerButton.Visible = GroupedNavigationBar.ShowFewerButtonsItemVisible;
        }

        void groupedNavigationBar_AddOrRemoveButtonsItemVisibleChanged(object sender, EventArgs e) {
            if (showOrHideButtonsDropDown != null)
                showOrHideButtonsDropDown.Visible = GroupedNavigationBar.AddOrRemoveButtonsItemVisible;
        }

        /// <summary>
        /// Does nothing until RebuildPopupMenu(true) has created the submenu; it then lists one
        /// toggle for every group, hidden ones included.
        /// </summary>
        public void RebuildShowOrHideButtonsPopupMenu() {
            if (showOrHideButtonsPopupMenu == null)
                return;
            showOrHideButtonsPopupMenu.Items.Clear();
            showOrHideButtons.Clear();
            foreach (NavigationBarGroup group in GroupedNavigationBar.Groups) {
                var button = new NavigationBarOutlookPopupMenuGroupVisibleButton(GroupedNavigationBar, group);
                showOrHideButtons.Add(button);
                showOrHideButtonsPopupMenu.Items.Add(button);
            }
        }

        public void UpdateShowOrHideButtonsState() {
            foreach (NavigationBarOutlookPopupMenuGroupVisibleButton button in showOrHideButtons) {
                button.UpdateState();
            }
        }

        /// <summary>
        /// With false, the existing show more, show fewer and add-or-remove items are re-added as
        /// they are, and only the custom items and overflow section are built again. Clearing first
        /// keeps those items in a fixed order at the top.
        /// </summary>
        public void RebuildPopupMenu(bool recreateStandardButtons) {
            PopupMenu.Items.Clear();
            groupHeaderButtons.Clear();
            if (recreateStandardButtons) {
                showMoreButton = new NavigationBarOutlookPopupMenuButton(this, PopupMenuButtonAction.ShowMoreButtons,
                    GroupedNavigationBar.GetShowMoreButtonsItemLabel(), GroupedNavigationBar.GetShowMoreButtonsItemImage());
                showFewerButton = new NavigationBarOutlookPopupMenuButton(this, PopupMenuButtonAction.ShowFewerButtons,
                    GroupedNavigationBar.GetShowFewerButtonsItemLabel(), GroupedNavigationBar.GetShowFewerButtonsItemImage());
                showOrHideButtonsDropDown = new DropDown();
                showOrHideButtonsDropDown.Text = GroupedNavigationBar.GetAddOrRemoveButtonsItemLabel();
                showOrHideButtonsDropDown.SmallImages.SetImage(DropDownState.Normal, GroupedNavigationBar.GetAddOrRemoveButtonsItemImage());
                // The chained assignment also stores the submenu in the field that
                // RebuildShowOrHideButtonsPopupMenu fills next.
                showOrHideButtonsDropDown.Popup = showOrHideButtonsPopupMenu = new PopupMenu(showOrHideButtonsDropDown);
                RebuildShowOrHideButtonsPopupMenu();
            }

            PopupMenu.Items.Add(showMoreButton);
            PopupMenu.Items.Add(showFewerButton);
            PopupMenu.Items.Add(showOrHideButtonsDropDown);

            // Custom items come after the standard items and before the overflow groups.
            GroupedNavigationBar.AddCustomOutlookMenuItems(PopupMenu);

            List<NavigationBarGroup> visibleGroupsNotFitInIconsRow = IconBar.GetGroupsThatDontFitInIconsRow();
            // The separator and group buttons are added only when at least one visible group
            // overflowed.
            if (visibleGroupsNotFitInIconsRow.Count > 0) {
                PopupMenu.Items.Add(new Separator());
                foreach (NavigationBarGroup group in visibleGroupsNotFitInIconsRow) {
                    var button = new NavigationBarOutlookPopupMenuGroupHeaderButton(GroupedNavigationBar, group);
                    groupHeaderButtons.Add(button);
                    PopupMenu.Items.Add(button);
                }
            }
        }

        /// <summary>
        /// Maps a menu command to the bar's handler; any value besides the two actions throws
        /// ApplicationException.
        /// </summary>
        public void ReflectPopupMenuButtonAction(PopupMenuButtonAction action) {
            switch (action) {
                case PopupMenuButtonAction.ShowMoreButtons:
                    GroupedNavigationBar.ReflectShowMoreButtonsPopupMenuButtonClick();
                    break;
                case PopupMenuButtonAction.ShowFewerButtons:
                    GroupedNavigationBar.ReflectShowFewerButtonsPopupMenuButtonClick();
                    break;
                default:
                    throw new ApplicationException();
            }
        }

        /// <summary>
        /// Called from the icon bar when the expanded group changes.
        /// </summary>
        public void UpdateButtonsPressedState() {
            foreach (NavigationBarOutlookPopupMenuGroupHeaderButton button in groupHeaderButtons) {
                button.UpdateState();
            }
        }
    }
}
