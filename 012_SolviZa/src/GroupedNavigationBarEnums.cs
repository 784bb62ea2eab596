using System;
using System.Windows.Forms;

namespace SolviZa
{
    /// <summary>
    /// How group headers show their images.
    /// </summary>
    public enum GroupedNavigationBarGroupHeaderImageMode
    {
        LargeImages,
        SmallImages,
        DontDisplayImages,
        /// <summary>Older name of LargeImages: large images on headers and on the Outlook icon bar buttons.</summary>
        LargeImagesOnActiveGroupButtons = LargeImages,
    }

    /// <summary>
    /// Layout of image and text inside a navigation item.
    /// </summary>
    public enum GroupedNavigationBarItemDisplayMode
    {
        LargeImageTextHorizontal,
        SmallImageTextHorizontal,
        LargeImageTextVertical,
        SmallImageTextVertical,
        LargeImage,
        SmallImage,
        TextWithoutImage,
    }

    /// <summary>
    /// Whether clicking an item only acts, keeps one selected, or toggles selection.
    /// </summary>
    public enum GroupedNavigationBarItemActionMode
    {
        Action,
        RadioSelection,
        Selection,
    }

    /// <summary>
    /// Overall group behavior; Outlook mode uses the icon bar and minimized content popup.
    /// </summary>
    public enum GroupedNavigationBarBehaviorMode
    {
        Normal,
        Accordion,
        Outlook,
        /// <summary>Older name of Normal, where groups expand on their own and the whole bar scrolls.</summary>
        Windows = Normal,
        /// <summary>Older name of Normal, where the bar and its groups scroll as one.</summary>
        SynchronizedScrollingMode = Normal,
    }

    /// <summary>
    /// How a group's content height is chosen.
    /// </summary>
    public enum NavigationBarGroupContentSizeMode
    {
        Auto,
        UsePreferredSize,
        UseSize,
        /// <summary>Older name of Auto, which keeps a content control's own height unless it is an items container.</summary>
        PreserveTheLastContentControlHeight = Auto,
    }

    /// <summary>
    /// Kind of element found under a point.
    /// </summary>
    public enum NavigationBarHitTestResultType
    {
        Item,
        Group,
        Other,
    }
}
