/*
 * Runs two captures through Snap, which receives each capture as a deferred delegate so that both
 * share one save-or-report path. The second shooter copies only the thumbnail size and fit mode
 * from the first; its other settings are not set here. Both shooters are disposed only after both
 * snaps have run. Main always returns 0; the count of saved files is only printed.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using Syteren.HtmlCaptureNet;

// Snaps an HTML string and a URL with SnapShooter, asking for a 320-pixel-wide thumbnail with a
// margin, and saves each image it gets or prints the Status or HtmlCaptureException it gets
// instead. Usage: HtmlCaptureNet.Example.exe [output folder] [url]
internal static class Program
{
    private static int Main(string[] args)
    {
        string folder = args.Length > 0 ? args[0] : Directory.GetCurrentDirectory();
        string url = args.Length > 1 ? args[1] : "http://127.0.0.1/";
        Directory.CreateDirectory(folder);

        SnapShooter shooter = new SnapShooter();
        shooter.TimeOut = 10000;
        shooter.BrowserSize = new Size(1024, 768);
        shooter.ThumbnailSize = new Size(320, 240);
        shooter.ThumbFitMode = ThumbFitMode.FitToWidth;
        shooter.Margin = new Margin(8);
        shooter.MarginColor = Color.LightGray;
        Console.WriteLine("Thumbnail: {0}x{1}, {2}, margin {3}", shooter.ThumbnailSize.Width, shooter.ThumbnailSize.Height, shooter.ThumbFitMode, shooter.Margin.Left);

        int saved = 0;
        // The lambda defers the call until Snap's try block, so an HtmlCaptureException is caught
        // and reported there.
        saved += Snap("html", folder, () => shooter.SnapHtmlString("<html><body><h1>Hello</h1></body></html>"), shooter);
        // A fresh shooter: one whose snap threw stays Busy.
        SnapShooter second = new SnapShooter();
        second.ThumbnailSize = shooter.ThumbnailSize;
        second.ThumbFitMode = shooter.ThumbFitMode;
        saved += Snap("url " + url, folder, () => second.SnapUrl(url), second);
        shooter.Dispose();
        second.Dispose();
        Console.WriteLine("{0} image(s) saved.", saved);
        return 0;
    }

    private static int Snap(string what, string folder, Func<Status> snap, SnapShooter shooter)
    {
        // Only HtmlCaptureException is caught; any other exception propagates out of Main.
        try
        {
            Status status = snap();
            Console.WriteLine("Snap {0}: Status {1}", what, status);
            if (status == Status.Ok && shooter.Image != null)
            {
                // The file name depends only on the label prefix, so a rerun overwrites html.png
                // or url.png.
                string file = Path.Combine(folder, (what.StartsWith("url") ? "url" : "html") + ".png");
                shooter.Image.Save(file, ImageFormat.Png);
                Console.WriteLine("  saved {0} ({1}x{2})", file, shooter.Image.Width, shooter.Image.Height);
                return 1;
            }
        }
        catch (HtmlCaptureException ex)
        {
            Console.WriteLine("Snap {0}: HtmlCaptureException {1}", what, ex.Message);
            if (ex.InnerException != null)
                Console.WriteLine("  because {0}: {1}", ex.InnerException.GetType().Name, ex.InnerException.Message);
        }
        // A non-Ok status or a null Image also reaches this line, so it adds nothing to the saved
        // count.
        return 0;
    }
}
