/*
 * Declares the handler type for completion events, which SnapShooter forwards to its own
 * subscribers.
 */
namespace Syteren.HtmlCaptureNet
{
    public delegate void CompleteEventHandler(object sender, CompleteEventArgs e);
}
