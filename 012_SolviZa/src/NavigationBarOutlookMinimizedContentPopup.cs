/*
 * A popup that hosts the minimized content, keeping a link to its drop-down and resizing to its
 * content whenever width or height changes.
 */
namespace SolviZa {
    public class NavigationBarOutlookMinimizedContentPopup : Popup {
        public readonly NavigationBarOutlookMinimizedContentDropDown DropDown;

        public NavigationBarOutlookMinimizedContentPopup(NavigationBarOutlookMinimizedContentDropDown dropDown) {
            DropDown = dropDown;
            SizeToContentMode = SizeToContentMode.WidthOrHeightChanged;
        }
    }
}
