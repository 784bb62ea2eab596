using System.Windows.Forms;

namespace SolviZa
{
    /// <summary>
    /// Side toward which the minimize button's arrow points.
    /// </summary>
    public enum NavigationBarCaptionMinimizeButtonDirection
    {
        Left,
        Right,
    }
}
