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
    }

    /// <summary>
    /// How a group's content height is chosen.
    /// </summary>
    public enum NavigationBarGroupContentSizeMode
    {
        Auto,
        UsePreferredSize,
        UseSize,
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
