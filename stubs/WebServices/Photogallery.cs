// Stand-in for the vendor's photo gallery service: its description (list and edit routes), the
// signed-in account's galleries with their albums and routes, an image route that draws a PNG of
// a gallery at the size asked, and the gallery's preview and edit pages. The galleries are the
// stand-in's own data; the list and edit pages need an access token that sign-in issued.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Net;
using Newtonsoft.Json.Linq;

namespace WebServices
{
    public partial class StandIn
    {
        private class Gallery
        {
            public int Id;
            public string Name;
            public Color Color;
            public (int id, string name)[] Albums;
        }

        /// <summary>Each account's galleries; the first album of a gallery is its default one.</summary>
        private readonly Dictionary<string, Gallery[]> m_galleries = new Dictionary<string, Gallery[]>
        {
            ["demo@example.com"] = new[]
            {
                new Gallery { Id = 1, Name = "Holidays", Color = Color.SteelBlue, Albums = new[] { (11, "Beach"), (12, "Mountains"), (13, "City") } },
                new Gallery { Id = 2, Name = "Portraits", Color = Color.IndianRed, Albums = new[] { (21, "Studio") } },
            },
        };

        /// <summary>The access tokens that sign-in issued, with the account each is for.</summary>
        private readonly Dictionary<string, string> m_tokens = new Dictionary<string, string>();

        private string IssueToken(string email)
        {
            string token = Guid.NewGuid().ToString("N");
            lock (m_tokens) m_tokens[token] = email;
            return token;
        }

        /// <summary>The account of the request's access_token, or null.</summary>
        private string Account(HttpListenerRequest req)
        {
            string token = req.QueryString["access_token"];
            lock (m_tokens) return token != null && m_tokens.TryGetValue(token, out string email) ? email : null;
        }

        private static bool IsPhotogallery(string path) =>
            path == "/api/services/photogallery" || path == "/api/photogallery/list" || path == "/photogallery/edit" || path.StartsWith("/photogallery/");

        private void AnswerPhotogallery(HttpListenerContext ctx, string path)
        {
            var req = ctx.Request;
            if (path == "/api/services/photogallery")
            {
                var description = new JObject
                {
                    ["name"] = "photogallery",
                    ["route"] = new JObject { ["list"] = Address + "/api/photogallery/list", ["edit"] = Address + "/photogallery/edit" },
                };
                Send(ctx, 200, "application/json", description.ToString(Newtonsoft.Json.Formatting.None));
                return;
            }
            string account = Account(req);
            if (path == "/api/photogallery/list")
            {
                if (account == null) { Send(ctx, 401, "application/json", "{\"message\":\"Sign in first.\"}"); return; }
                string lang = req.QueryString["pageLang"];
                if (string.IsNullOrEmpty(lang)) lang = "en";
                var list = new JArray();
                foreach (var g in m_galleries.TryGetValue(account, out var mine) ? mine : new Gallery[0])
                    list.Add(new JObject
                    {
                        ["id"] = g.Id,
                        ["name"] = g.Name,
                        ["defaultAlbumId"] = g.Albums[0].id,
                        ["albums"] = new JArray(g.Albums.Select(a => new JObject { ["id"] = a.id, ["name"] = a.name, ["route"] = Routes(lang, g.Id, a.id) })),
                        ["route"] = Routes(lang, g.Id, 0),
                    });
                Send(ctx, 200, "application/json", list.ToString(Newtonsoft.Json.Formatting.None));
                return;
            }

            // /photogallery[/lang]/kind[/id[/album/albumId]]
            var parts = path.Trim('/').Split('/').Skip(1).ToList();
            string pageLang = parts.Count > 0 && parts[0].Length == 2 ? parts[0] : "en";
            if (parts.Count > 0 && parts[0].Length == 2) parts.RemoveAt(0);
            string kind = parts.Count > 0 ? parts[0] : "";
            int id = parts.Count > 1 && int.TryParse(parts[1], out int i) ? i : 0;
            int albumId = parts.Count > 3 && parts[2] == "album" && int.TryParse(parts[3], out int j) ? j : 0;
            var gallery = m_galleries.Values.SelectMany(g => g).FirstOrDefault(g => g.Id == id);
            if (id != 0 && (gallery == null || albumId != 0 && !gallery.Albums.Any(a => a.id == albumId))) { Send(ctx, 404, "text/plain", "No such gallery"); return; }
            bool albumsButton = req.QueryString["albumsButtonVisible"] != "0";

            if (kind == "image" && gallery != null)
            {
                int w = Pixels(req.QueryString["width"]), h = Pixels(req.QueryString["height"]);
                if (w == 0 || h == 0) { Send(ctx, 400, "text/plain", "width and height are NNNpx"); return; }
                Send(ctx, 200, "image/png", Image(gallery, albumId, albumsButton, w, h));
            }
            else if (kind == "preview" && gallery != null)
            {
                var album = albumId != 0 ? gallery.Albums.First(a => a.id == albumId) : gallery.Albums[0];
                string color = ColorTranslator.ToHtml(gallery.Color);
                string tiles = string.Concat(Enumerable.Range(1, 6).Select(n =>
                    "<div style='background:" + color + ";opacity:" + (0.4 + n * 0.1).ToString(System.Globalization.CultureInfo.InvariantCulture) + "'>" + album.name + " " + n + "</div>"));
                string albums = albumsButton && gallery.Albums.Length > 1
                    ? "<nav>" + string.Join(" ", gallery.Albums.Select(a => "<a href='" + Address + "/photogallery/" + pageLang + "/preview/" + gallery.Id + "/album/" + a.id + "'>" + a.name + "</a>")) + "</nav>" : "";
                Send(ctx, 200, "text/html", "<!DOCTYPE html>\n<html lang='" + pageLang + "'><head><meta charset='utf-8'><title>" + gallery.Name + "</title><style>"
                    + "body{margin:0;font-family:sans-serif;overflow:hidden}div.g{display:grid;grid-template-columns:repeat(3,minmax(0,1fr));gap:4px;padding:4px}div.g div{height:60px;color:#fff;padding:4px;overflow:hidden}nav{padding:4px}"
                    + "</style></head><body><h3>" + gallery.Name + " - " + album.name + "</h3>" + albums + "<div class='g'>" + tiles + "</div></body></html>\n");
            }
            else if (kind == "edit")
            {
                if (account == null) { Send(ctx, 401, "text/html", Page("Sign in required", "<p>Sign in to manage your galleries.</p>")); return; }
                var mine = m_galleries.TryGetValue(account, out var g) ? g : new Gallery[0];
                if (gallery != null && !mine.Contains(gallery)) { Send(ctx, 403, "text/plain", "Not your gallery"); return; }
                string items = string.Concat(mine.Select(x => "<li" + (x == gallery ? " class='current'" : "") + ">" + x.Name + ": "
                    + string.Join(", ", x.Albums.Select(a => a.id == albumId ? "<b>" + a.name + "</b>" : a.name)) + "</li>"));
                Send(ctx, 200, "text/html", Page(gallery != null ? "Edit " + gallery.Name : "Your galleries", "<ul>" + items + "</ul>"));
            }
            else
                Send(ctx, 404, "text/plain", "Not found");
        }

        private JObject Routes(string lang, int id, int albumId)
        {
            string tail = "/" + id + (albumId != 0 ? "/album/" + albumId : "");
            return new JObject
            {
                ["edit"] = Address + "/photogallery/" + lang + "/edit" + tail,
                ["preview"] = Address + "/photogallery/" + lang + "/preview" + tail,
                ["image"] = Address + "/photogallery/" + lang + "/image" + tail,
                ["pageLang"] = lang,
            };
        }

        /// <summary>"250px" gives 250; anything else, or a size out of 1..4000, gives 0.</summary>
        private static int Pixels(string value) =>
            value != null && value.EndsWith("px") && int.TryParse(value.Substring(0, value.Length - 2), out int n) && n > 0 && n <= 4000 ? n : 0;

        /// <summary>The gallery as a picture: its tiles in the gallery's colour, its and the album's name, and the albums button.</summary>
        private static byte[] Image(Gallery gallery, int albumId, bool albumsButton, int w, int h)
        {
            var album = albumId != 0 ? gallery.Albums.First(a => a.id == albumId) : gallery.Albums[0];
            using (var bmp = new Bitmap(w, h))
            using (var g = Graphics.FromImage(bmp))
            using (var font = new Font(FontFamily.GenericSansSerif, Math.Max(6, Math.Min(w, h) / 16f), GraphicsUnit.Pixel))
            {
                g.Clear(Color.White);
                int bar = (int)(font.Height * 1.6f);
                for (int n = 0; n < 6; n++)
                {
                    int cw = w / 3, ch = (h - bar) / 2;
                    int alpha = 110 + n * 25 + (album.id % 10) * 5;
                    using (var brush = new SolidBrush(Color.FromArgb(Math.Min(255, alpha), gallery.Color)))
                        g.FillRectangle(brush, (n % 3) * cw + 2, bar + (n / 3) * ch + 2, cw - 4, ch - 4);
                }
                g.DrawString(gallery.Name + " - " + album.name, font, Brushes.Black, 4, (bar - font.Height) / 2f);
                if (albumsButton && gallery.Albums.Length > 1)
                {
                    var size = g.MeasureString("Albums", font);
                    var r = new RectangleF(w - size.Width - 10, 2, size.Width + 6, bar - 4);
                    g.FillRectangle(Brushes.DimGray, r);
                    g.DrawString("Albums", font, Brushes.White, r.X + 3, r.Y + (r.Height - font.Height) / 2f);
                }
                var ms = new MemoryStream();
                bmp.Save(ms, ImageFormat.Png);
                return ms.ToArray();
            }
        }
    }
}
