// Stand-in for CefSharp's off-screen browser: each call hands the address (a file path or URL) to
// `chromium --headless` and answers from what it prints or writes.
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading.Tasks;

namespace CefSharp.OffScreen
{
    public class ChromiumWebBrowser : IDisposable
    {
        public ChromiumWebBrowser(string address) { Address = address; }

        public string Address { get; }
        public Size Size { get; set; }

        /// <summary>Succeeds when chromium loads the page (it prints the page's DOM only for a page that loaded).</summary>
        public async Task<LoadUrlAsyncResponse> WaitForInitialLoadAsync()
        {
            string dom = await Cef.RunChromiumAsync(Address, "--dump-dom").ConfigureAwait(false);
            return new LoadUrlAsyncResponse { Success = dom.Trim().Length > 0 };
        }

        /// <summary>
        /// Evaluates the expression in the page once it has loaded, at the browser's size. chromium is
        /// given a copy of a local page (next to it, so relative links still resolve) with a script that
        /// stores the value on the html element, and the value is read back from the dumped DOM. An
        /// address that is not a local file, or an expression that throws, gives Success false.
        /// </summary>
        public async Task<JavascriptResponse> EvaluateScriptAsync(string script)
        {
            string file = LocalFile();
            if (file == null)
                return new JavascriptResponse { Success = false };
            string copy = Path.Combine(Path.GetDirectoryName(file), Path.GetFileName(file) + "." + Guid.NewGuid().ToString("N") + ".cefeval.html");
            try
            {
                File.Copy(file, copy);
                File.AppendAllText(copy, "<script>addEventListener('load',function(){var v=eval(" + JsString(script) + ");var h=document.documentElement;" +
                    "if(v!=null)h.setAttribute('data-cef-result',String(v));h.setAttribute('data-cef-done','');});</script>");
                string dom = await Cef.RunChromiumAsync(copy, "--hide-scrollbars", "--window-size=" + Math.Max(1, Size.Width) + "," + Math.Max(1, Size.Height), "--dump-dom").ConfigureAwait(false);
                if (!Regex.IsMatch(dom, @"<html[^>]*\sdata-cef-done"))
                    return new JavascriptResponse { Success = false };
                Match m = Regex.Match(dom, "<html[^>]*\\sdata-cef-result=\"([^\"]*)\"");
                return new JavascriptResponse { Success = true, Result = m.Success ? Typed(WebUtility.HtmlDecode(m.Groups[1].Value)) : null };
            }
            finally
            {
                File.Delete(copy);
            }
        }

        /// <summary>Renders the page at the browser's size and returns the PNG bytes.</summary>
        public async Task<byte[]> CaptureScreenshotAsync()
        {
            int width = Math.Max(1, Size.Width), height = Math.Max(1, Size.Height);
            // Debian's chromium 156 paints only the top (height - 87) rows of a window 88 to 149
            // pixels high; such a page is rendered 150 high and cut to the height asked for.
            int renderHeight = height >= 88 && height < 150 ? 150 : height;
            string png = Path.Combine(Path.GetTempPath(), "cef-" + Guid.NewGuid().ToString("N") + ".png");
            try
            {
                await Cef.RunChromiumAsync(Address, "--hide-scrollbars", "--window-size=" + width + "," + renderHeight, "--screenshot=" + png).ConfigureAwait(false);
                if (!File.Exists(png))
                    throw new InvalidOperationException("chromium wrote no screenshot of " + Address);
                if (renderHeight == height)
                    return File.ReadAllBytes(png);
                using (var full = new Bitmap(png))
                using (var cut = full.Clone(new Rectangle(0, 0, width, height), full.PixelFormat))
                using (var ms = new MemoryStream())
                {
                    cut.Save(ms, ImageFormat.Png);
                    return ms.ToArray();
                }
            }
            finally
            {
                File.Delete(png);
            }
        }

        public void Dispose() { }

        // "file:///" + "/tmp/a%20b.html" and plain paths name a local file; anything else is not local.
        private string LocalFile()
        {
            string path = Address;
            if (path.StartsWith("file:", StringComparison.OrdinalIgnoreCase))
                path = "/" + Uri.UnescapeDataString(path.Substring(5)).TrimStart('/');
            return File.Exists(path) ? path : null;
        }

        private static string JsString(string s)
        {
            var sb = new StringBuilder("\"");
            foreach (char c in s)
            {
                if (c == '"' || c == '\\') sb.Append('\\').Append(c);
                else if (c < ' ' || c == '<' || c == '\u2028' || c == '\u2029') sb.Append("\\u").Append(((int)c).ToString("x4"));
                else sb.Append(c);
            }
            return sb.Append('"').ToString();
        }

        // Numbers come back as numbers, as a script engine would hand them; anything else as text.
        private static object Typed(string text)
        {
            if (int.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, out int i)) return i;
            if (double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out double d)) return d;
            return text;
        }
    }
}
