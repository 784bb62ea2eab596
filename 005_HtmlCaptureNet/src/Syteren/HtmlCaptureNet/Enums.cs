/*
 * Adds private fields and a static Empty instance to the partial Proxy and Credential structs, and
 * lists the fit modes that SnapShooter.ThumbFitMode passes on to the thumbnail options.
 */
namespace Syteren.HtmlCaptureNet
{
    public partial struct Proxy
    {
        private string host;
        private int port;
        public static readonly Proxy Empty;
    }

    public partial struct Credential
    {
        private string userName;
        private string password;
        public static readonly Credential Empty;
    }

    public enum ThumbFitMode
    {
        FitExactly,
        FitToPage,
        FitToWidth,
        FitToWidthCrop,
        FitToHeight,
        FitToHeightCrop
    }
}
