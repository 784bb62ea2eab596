using System;
using System.Collections.Concurrent;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Threading;
using System.Threading.Tasks;

namespace LMWebCreatorCommon
{
  /// <summary>
  /// Counts nested busy scopes; IsProcessing stays true until every token from Start has been
  /// disposed.
  /// </summary>
  public class ProcessingHelper
  {
    private int _processingCount;

    public bool IsProcessing => Volatile.Read(ref _processingCount) > 0;

    // Verwendung: using (helper.Start()) { ... }
    public IDisposable Start()
    {
      // Incremented before the token exists, so the count is already raised when the caller's
      // using block begins.
      Interlocked.Increment(ref _processingCount);
      return new ProcessingToken(this);
    }

    private void Stop()
    {
      Interlocked.Decrement(ref _processingCount);
    }

    private sealed class ProcessingToken : IDisposable
    {
      private ProcessingHelper _owner;
      private int _disposed; // 0 = nicht disposed, 1 = disposed

      public ProcessingToken(ProcessingHelper owner)
      {
        _owner = owner;
      }

      public void Dispose()
      {
        // Exchange makes Dispose idempotent: a second or concurrent Dispose sees 1 and returns, so
        // one token decrements the count at most once.
        if (Interlocked.Exchange(ref _disposed, 1) != 0)
          return;

        _owner?.Stop();
        // Dropping the owner reference leaves a disposed token holding nothing.
        _owner = null;
      }
    }

    /// <summary>
    /// CefSharp off-screen snapshot helper. Renders the given URL using CefSharp's
    /// OffScreen ChromiumWebBrowser and captures a screenshot, saving it as PNG.
    /// </summary>
    public static class CefSharpSnapshotHelper
    {
      /// <summary>
      /// Navigates to url, waits for load, optionally adjusts size for full-page capture,
      /// takes a screenshot and saves as PNG.
      /// </summary>
      public static async Task<bool> CaptureSnapshotAsync(string url, string outputPath, int width, int height, bool autoHeight)
      {
        // IsInitialized is a nullable bool; null counts as not initialized and the method returns
        // false instead of creating a browser.
        if (!(CefSharp.Cef.IsInitialized ?? false))
          return false;

        // Create an offscreen browser (no UI control needed).
        var browser = new CefSharp.OffScreen.ChromiumWebBrowser(url);

        try
        {
          // Width and height are clamped to at least 1, so zero or negative input still gives a
          // valid browser size.
          browser.Size = new System.Drawing.Size(Math.Max(1, width), Math.Max(1, height));

          var loadResult = await browser.WaitForInitialLoadAsync().ConfigureAwait(false);
          if (loadResult == null || !loadResult.Success)
            return false;

          if (autoHeight)
          {
            // Ask the page for its full document height and enlarge the viewport accordingly.
            var sizeResponse = await browser.EvaluateScriptAsync(
              "Math.max(document.body.scrollHeight, document.documentElement.scrollHeight)").ConfigureAwait(false);
            var sizeText = sizeResponse?.Result?.ToString();
            // Only a successful script result that converts to text is parsed; otherwise the
            // viewport keeps the requested height.
            if (sizeResponse?.Success == true && sizeText != null)
            {
              try
              {
                // Parsing uses the invariant culture, so a result such as "2400" gives 2400 pixels
                // whatever the user's locale. Non-numeric or out-of-range text leaves the size
                // unchanged.
                int docHeight = int.Parse(sizeText, System.Globalization.CultureInfo.InvariantCulture);
                browser.Size = new System.Drawing.Size(Math.Max(1, width), Math.Max(1, docHeight));
              }
              catch (FormatException) { }
              catch (OverflowException) { }
            }
          }

          // Give the page a moment to settle before capturing.
          await Task.Delay(100).ConfigureAwait(false);

          // This second wait has no ConfigureAwait(false), unlike the awaits before it.
          await browser.WaitForInitialLoadAsync();

          byte[] imageBytes = await browser.CaptureScreenshotAsync();
          using (var ms = new MemoryStream(imageBytes))
          using (var bmp = new Bitmap(ms))
          {
            bmp.Save(outputPath.Replace('\\', Path.DirectorySeparatorChar), ImageFormat.Png);
          }

          return true;
        }
        finally
        {
          // The finally block disposes the browser on every path, including the early false
          // returns and exceptions.
          browser?.Dispose();
        }
      }
    }
  }  
}
