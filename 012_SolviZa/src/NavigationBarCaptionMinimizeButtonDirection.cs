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
        /// <summary>Older name of Left, the default.</summary>
        Up = Left,
    }
}
