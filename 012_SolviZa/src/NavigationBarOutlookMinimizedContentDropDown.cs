/*
 * Shows the expanded group's content control in a popup while the bar is minimized, instead of
 * inside the bar. The constructor wires the popup, its child control and a horizontal resizer. On
 * minimizing, the content control moves from the bar's Controls into the popup child; on
 * restoring, it moves back. If the expanded group changes while minimized, the old content is
 * returned to the bar before the new one is moved in, under suspended layout, and the popup's
 * bounds are invalidated.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace SolviZa {
    [ToolboxItem(false)]
    public class NavigationBarOutlookMinimizedContentDropDown : DropDown {
        readonly NavigationBarOutlookMinimizedContentPopup popup;
        readonly NavigationBarOutlookMinimizedContentPopupChildControl popupChildControl;
        public readonly GroupedNavigationBar GroupedNavigationBar;

        public NavigationBarOutlookMinimizedContentDropDown(GroupedNavigationBar groupedNavigationBar) {
            GroupedNavigationBar = groupedNavigationBar;
            GroupedNavigationBar.MinimizedChanged += new System.EventHandler(GroupedNavigationBar_MinimizedChanged);
            GroupedNavigationBar.ExpandedGroupChanged += new PropertyChangedEventHandler<NavigationBarGroup>(GroupedNavigationBar_ExpandedGroupChanged);
            popup = new NavigationBarOutlookMinimizedContentPopup(this);
            Popup = popup;
            popupChildControl = new NavigationBarOutlookMinimizedContentPopupChildControl(this, popup);
            popupChildControl.HResizer = new NavigationBarOutlookMinimizedContentPopupHResizer(this, popupChildControl);
            popup.Child = popupChildControl;
            PopupPlacementMode = PopupPlacementMode.BelowToLeft;
            HidePopupOnClickMode = HidePopupMode.Never;
        }

        void GroupedNavigationBar_ExpandedGroupChanged(object sender, PropertyChangedEventArgs<NavigationBarGroup> e) {
            if (GroupedNavigationBar.Minimized) {
                Popup.Child.SuspendLayout();
                // The old content is returned first, so the child holds only one content control
                // when the new one is added.
                groupedNavigationBar_MinimizedChanged();
                // The parameterless popup_DropDown_VisibleChanged is the step that moves the
                // expanded group's content into the popup.
                popup_DropDown_VisibleChanged();
                // The new content may need a different size, so the popup's cached bounds are
                // marked stale.
                Popup.InvalidateActualBounds();
                Popup.Child.ResumeLayout();
            }
        }

        void GroupedNavigationBar_MinimizedChanged(object sender, System.EventArgs e) {
            if (GroupedNavigationBar.Minimized)
                popup_DropDown_VisibleChanged();
            else
                groupedNavigationBar_MinimizedChanged();
        }

        void popup_DropDown_VisibleChanged() {
            // The control is removed from the bar before being given to the popup child;
            // ExpandedGroup is read without a null check.
            System.Windows.Forms.Control control = GroupedNavigationBar.ExpandedGroup.ContentControl;
            if (control != null) {
                GroupedNavigationBar.Controls.Remove(control);
                popupChildControl.ContentControl = control;
            }
        }

        void groupedNavigationBar_MinimizedChanged() {
            System.Windows.Forms.Control control = popupChildControl.ContentControl;
            if (control != null) {
                // The content is cleared from the popup child before it is added back to the bar.
                popupChildControl.ContentControl = null;
                GroupedNavigationBar.Controls.Add(control);
            }
        }
        protected override void OnPaintForeground(PaintEventArgs e) {
            GroupedNavigationBar.PaintManager.PaintNavigationBarMinimizedContentDropDownForeground(this, e.Graphics);
        }

        protected override void PaintBackground(PaintEventArgs e) {
            PaintStandardBackground(e);
            GroupedNavigationBar.PaintManager.PaintNavigationBarMinimizedContentDropDownBackground(this, e.Graphics);
        }
    }
}
