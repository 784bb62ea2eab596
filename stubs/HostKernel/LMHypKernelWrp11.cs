// Stand-in for the host's kernel COM wrapper (LMHypKernelWrp11): one page held in memory, its
// objects, palette, paths and application data, and the page file and export that the host
// program writes. Only the members that the parts call.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using KernelManageObject;

namespace LMHypKernelWrp11
{
    public partial interface ILMKernel
    {
        string GetEditFont();
        string GetEditFontRef();
        float GetEditFontSizeRef();
        void GetOpenFileInitialDirectory(string key, ref string directory);
        void SetOpenFileInitialDirectory(string key, string filename);
        string ScnPath { get; set; }
        void GetRegKeyBase(out string key);
        void GetApplicationData(string key, out string value);
    }

    /// <summary>The kernel's coclass name.</summary>
    public class CLMKernelClass : CLMKernel
    {
    }

    public partial class CLMKernel : ILMKernel
    {
        /// <summary>Creates the plug-in for a dllname; the host program registers its page objects here.</summary>
        public static Func<string, CLMManageObject> ObjectFactory = dll => null;

        /// <summary>The kernel's own wrapper for a dllname that has one (the host's menus, three items to start); null gives a plain object.</summary>
        public static Func<CLMKernel, string, string, CLMObject> WrapperFactory = (kernel, dll, name) =>
        {
            if (dll != "LMMENU.DLL") return null;
            var menu = new LMHYPMENUWRP11.CLMMenu(kernel, name);
            for (int i = 1; i <= 3; i++) menu.AddMenuItem("Item " + i);
            return menu;
        };

        public readonly List<CLMObject> Objects = new List<CLMObject>();
        private readonly Dictionary<string, string> m_appData = new Dictionary<string, string>();

        /// <summary>The project folder, ending with a separator.</summary>
        public string ScnPath { get; set; } = "";
        /// <summary>The page file (.pag) of the page being edited.</summary>
        public string PageFilename { get; set; } = "";
        /// <summary>The folder the page is exported to, ending with a separator.</summary>
        public string WebPath { get; set; } = "";

        public CLMKernel LMKernel => this;

        public string GetEditFont() => "Arial";
        public string GetEditFontRef() => "Arial";
        public float GetEditFontSizeRef() => 8.25f;

        public void GetOpenFileInitialDirectory(string key, ref string directory)
        {
            if (m_appData.TryGetValue("OpenFile_" + key, out string d)) directory = d;
        }

        public void SetOpenFileInitialDirectory(string key, string filename)
        {
            m_appData["OpenFile_" + key] = Path.GetDirectoryName(filename);
        }

        /// <summary>Places a new object of the given plug-in on the page, with its default size.</summary>
        public CLMObject AddObject(string dllname, CLMManageObject manage, int x = 10, int y = 10)
        {
            int n = 1;
            string prefix = Path.GetFileNameWithoutExtension(dllname);
            while (Objects.Any(o => o.objectname == prefix + n)) n++;
            var obj = WrapperFactory(this, dllname, prefix + n) ?? new CLMObject(this, dllname, prefix + n);
            obj.x = x;
            obj.y = y;
            obj.ManageObject = manage;
            manage.Init(obj);
            int w = 100, h = 100;
            manage.GetDefaultWH(ref w, ref h);
            // A full-width object that gives no width of its own spans the page.
            if (w <= 0 && obj.IsFullWidth != 0) w = PageObject.w - obj.x;
            obj.w = w;
            obj.h = h;
            Objects.Add(obj);
            manage.ReGenerate();
            return obj;
        }

        /// <summary>
        /// Page file: a header, then for each object its dllname, name, geometry, its settings
        /// (CLMObject.SaveFields), the count of the records that follow, the object's page marker
        /// tag and the records its Save wrote; then the page script, the page's background colour
        /// and image, the image its masks recolour and the masks (file and colour). A "PAGE 1"
        /// file has no settings and no masks.
        /// </summary>
        public void SavePage(string path)
        {
            var fio = KernFileIO.KernFileIO.Create(path);
            fio.WriteString("PAGE 2");
            fio.WriteString(Objects.Count.ToString());
            foreach (var obj in Objects)
            {
                obj.ManageObject.PreSave();
                var records = new StringBuilder();
                var objFio = KernFileIO.KernFileIO.ToRecords(records);
                objFio.WriteString(obj.ManageObject.SetPageMarkerTag());
                obj.ManageObject.Save(objFio);
                objFio.Close();
                string[] lines = records.ToString().Split('\n');
                fio.WriteString(obj.dllname);
                fio.WriteString(obj.objectname);
                fio.WriteString(obj.x + " " + obj.y + " " + obj.w + " " + obj.h);
                obj.SaveFields(fio);
                fio.WriteString((lines.Length - 1).ToString());
                for (int i = 0; i < lines.Length - 1; i++) fio.WriteRecordLine(lines[i]);
            }
            fio.WriteString(LMScript);
            fio.WriteString(PageObject.BGColor);
            fio.WriteString(PageObject.BackgroundFile);
            fio.WriteString(PageObject.m_maskSource);
            fio.WriteString(PageObject.m_masks.Count.ToString());
            foreach (var mask in PageObject.m_masks)
            {
                fio.WriteString(mask.Key);
                fio.WriteString(mask.Value);
            }
            fio.Close();
            PageFilename = path;
        }

        /// <summary>Reads a page file back; an object whose Load fails is left out and named in the result.</summary>
        public List<string> LoadPage(string path)
        {
            var failed = new List<string>();
            var fio = KernFileIO.KernFileIO.Open(path);
            try
            {
                string s = null;
                fio.LoadStringW(ref s);
                if (s != "PAGE 1" && s != "PAGE 2") throw new InvalidDataException("not a page file: " + path);
                bool fields = s == "PAGE 2";
                Objects.Clear();
                fio.LoadStringW(ref s);
                int count = int.Parse(s);
                for (int i = 0; i < count; i++)
                {
                    string dll = null, name = null, geom = null, nrec = null;
                    fio.LoadStringW(ref dll);
                    fio.LoadStringW(ref name);
                    fio.LoadStringW(ref geom);
                    var settings = fields ? CLMObject.ReadFields(fio) : new List<string>();
                    fio.LoadStringW(ref nrec);
                    var records = new StringBuilder();
                    for (int r = int.Parse(nrec); r > 0; r--) records.Append(fio.ReadRecordLine()).Append('\n');
                    var g = geom.Split(' ').Select(int.Parse).ToArray();
                    var manage = ObjectFactory(dll);
                    if (manage == null) { failed.Add(name); continue; }
                    var obj = WrapperFactory(this, dll, name) ?? new CLMObject(this, dll, name);
                    obj.x = g[0]; obj.y = g[1]; obj.w = g[2]; obj.h = g[3];
                    obj.ManageObject = manage;
                    manage.Init(obj);
                    obj.ApplyFields(settings);
                    var objFio = KernFileIO.KernFileIO.FromRecords(records.ToString());
                    string tag = null;
                    objFio.LoadStringW(ref tag);
                    if (tag != manage.SetPageMarkerTag() || !manage.Load(objFio)) { failed.Add(name); continue; }
                    Objects.Add(obj);
                    manage.ReGenerate();
                }
                string script = null, bgColor = null, bgFile = null;
                LMScript = fio.LoadStringW(ref script) ? script : "";
                if (fio.LoadStringW(ref bgColor)) PageObject.BGColor = bgColor;
                if (fio.LoadStringW(ref bgFile)) PageObject.BackgroundFile = bgFile;
                PageObject.ClearMasks();
                PageObject.SetMaskSource("");
                if (fields && fio.LoadStringW(ref s))
                {
                    PageObject.SetMaskSource(s);
                    fio.LoadStringW(ref s);
                    for (int n = int.Parse(s); n > 0; n--)
                    {
                        string file = null, color = null;
                        fio.LoadStringW(ref file);
                        fio.LoadStringW(ref color);
                        PageObject.AddMask(file, color);
                    }
                }
            }
            finally
            {
                fio.Close();
            }
            PageFilename = path;
            PaletteFilename = Path.ChangeExtension(path, ".LMPAL");
            return failed;
        }

        public void GetCurrentHTMLName(out string path)
        {
            path = WebPath + Path.GetFileNameWithoutExtension(PageFilename == "" ? "index" : PageFilename) + ".html";
        }

        /// <summary>
        /// Writes the page's html file into WebPath: the CSS, the layout and the scripts that
        /// each object's export methods produce, in page order.
        /// </summary>
        public string ExportPage()
        {
            Directory.CreateDirectory(WebPath);
            GetCurrentHTMLName(out string htmlName);
            var css = new StringBuilder();
            var body = new StringBuilder();
            var pre = new StringBuilder();
            var next = new StringBuilder();
            var script = new StringBuilder();
            var js = new StringBuilder();
            var cssFio = KernFileIO.KernFileIO.ToText(css);
            var bodyFio = KernFileIO.KernFileIO.ToText(body);
            var preFio = KernFileIO.KernFileIO.ToText(pre);
            var nextFio = KernFileIO.KernFileIO.ToText(next);
            var scriptFio = KernFileIO.KernFileIO.ToText(script);
            var jsFio = KernFileIO.KernFileIO.ToText(js);
            int zindex = 1;
            foreach (var obj in Objects)
            {
                var m = obj.ManageObject;
                string id = obj.objectname;
                // A floating (mobile) object takes its place in the page's flow, with its margins.
                string cssObj = "#" + id + " {" + (obj.floating != 0 ? "position:relative;margin:" + obj.margin_top + "px " + obj.margin_right + "px " + obj.margin_bottom + "px " + obj.margin_left + "px;"
                    : "position:absolute;left:" + obj.x + "px;top:" + obj.y + "px;") + "width:" + obj.w + "px;height:" + obj.h + "px;z-index:" + zindex + ";}";
                m.ExportCSSObject(cssFio, cssObj, "", id, zindex, obj.IsInitialyVisible, obj.x, obj.y, obj.w, obj.h);
                int tab = 1;
                m.ExportHTMLLayoutObjectPre(bodyFio, "", "", obj.TextToolTip, id, ref tab);
                m.ExportToDHTML(scriptFio, id, "'" + id + "'");
                m.ExportDHTMLOtherScriptPre(preFio, zindex, jsFio);
                m.ExportDHTMLOtherScriptNext(nextFio, zindex, jsFio);
                zindex++;
            }
            // The program's script and style list (wc-jquery\include.txt, wc-jquerymobile\include.txt
            // for a mobile page), copied beside the page and linked in its order.
            string folder = Mobile ? "wc-jquerymobile" : "wc-jquery";
            CopyProgramFolder(folder, WebPath + folder);
            string include = WebPath + folder + Path.DirectorySeparatorChar + "include.txt";
            var links = new StringBuilder();
            if (File.Exists(include))
                foreach (string line in File.ReadAllLines(include).Where(l => l.Trim() != ""))
                    links.Append(line.EndsWith(".css") ? "<link rel='stylesheet' href='" + folder + "/" + line.Trim() + "'>\n" : "<script src='" + folder + "/" + line.Trim() + "'></script>\n");
            // jQuery with jQuery UI (in the program's wc-jquery) on a desktop page whose scripts use
            // "$" and do not include it, and the page script library when they call one of its functions.
            string used = body.ToString() + script + js + LMScript;
            if (!Mobile && Regex.IsMatch(used, @"\$[(.]") && !pre.ToString().Contains("jquery.min.js"))
                links.Append("<script src='wc-jquery/jquery.min.js'></script>\n<script src='wc-jquery/jquery-ui.min.js'></script>\n");
            // On a mobile page whose scripts use jQuery UI's widgets, the same jQuery UI after jQuery Mobile's jQuery.
            string jqueryUI = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "wc-jquery", "jquery-ui.min.js");
            if (Mobile && Regex.IsMatch(used, @"\.(datepicker|dialog)\b") && File.Exists(jqueryUI))
            {
                Directory.CreateDirectory(WebPath + "wc-jquery");
                File.Copy(jqueryUI, WebPath + "wc-jquery" + Path.DirectorySeparatorChar + "jquery-ui.min.js", true);
                links.Append("<script src='wc-jquery/jquery-ui.min.js'></script>\n");
            }
            string library = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "lmpagescripts.js");
            if (File.Exists(library) && Regex.Matches(File.ReadAllText(library), @"^function (\w+)\(", RegexOptions.Multiline).Cast<Match>().Any(f => Regex.IsMatch(used, @"\b" + f.Groups[1].Value + @"\(")))
            {
                File.Copy(library, WebPath + "lmpagescripts.js", true);
                links.Append("<script src='lmpagescripts.js'></script>\n");
            }
            pre.Insert(0, links.ToString());
            FindColorInPalette(PageObject.BGColor, out double _, out int br, out int bg, out int bb, out int _, -1);
            css.Insert(0, "body {background-color:rgb(" + br + "," + bg + "," + bb + ");" + PageBackgroundImageCSS() + "}\n");
            string html = "<!DOCTYPE html>\n<html>\n<head>\n<meta charset=\"utf-8\">\n<title>" + Path.GetFileNameWithoutExtension(htmlName) + "</title>\n"
                + "<style>\n" + css + "</style>\n" + pre + "</head>\n<body>\n" + body
                + "<script>\nvar LMObjects = []; var objindex = 0;\n"
                + "function LMDiv(id) { var e = document.getElementById(id); if (e) { e.Show = function () { e.style.visibility = 'visible'; }; e.Hide = function () { e.style.visibility = 'hidden'; }; } return e; }\n"
                + "function LMRollOver(id, visible) { var e = document.getElementById(id); if (e) { if (visible) e.Show(); else e.Hide(); } }\n"
                + script + LMScript + "\n"
                + string.Concat(Objects.Select(o => "LMDiv('" + o.objectname + "');\n"))
                + string.Concat(Objects.SelectMany(o => new[] { "OnClick", "OnMouseEnter", "OnMouseLeave", "OnMouseOver", "OnMouseOut" }.Select(ev =>
                    "if (typeof " + o.objectname + "_" + ev + " === 'function') document.getElementById('" + o.objectname + "')." + ev.ToLowerInvariant() + " = " + o.objectname + "_" + ev + ";\n")))
                // "Page loaded": the handler runs when the page has loaded, after the objects' own ready scripts.
                + string.Concat(Objects.Select(o => "if (typeof " + o.objectname + "_OnLoad === 'function') window.addEventListener('load', function () { setTimeout(" + o.objectname + "_OnLoad, 0); });\n"))
                + "</script>\n"
                + (js.Length > 0 ? "<script src='" + Path.GetFileNameWithoutExtension(htmlName) + ".js'></script>\n" : "")
                + next + "</body>\n</html>\n";
            File.WriteAllText(htmlName, html);
            if (js.Length > 0) File.WriteAllText(Path.ChangeExtension(htmlName, ".js"), js.ToString());
            return htmlName;
        }
    }

    public partial class CLMKernel
    {
        /// <summary>
        /// The page's background image in the web folder's images, as CSS: the image as it is, or,
        /// when the page has masks, the image the masks recolour (its mask source, else the
        /// background image) with each mask's palette colour where that mask is painted.
        /// </summary>
        private string PageBackgroundImageCSS()
        {
            string file = Local(FileToAbsolutePath(PageObject.m_maskSource));
            if (PageObject.m_masks.Count == 0 || !File.Exists(file)) file = Local(FileToAbsolutePath(PageObject.BackgroundFile));
            if (file == "" || !File.Exists(file)) return "";
            Directory.CreateDirectory(WebPath + "images");
            string name = PageObject.m_masks.Count > 0 ? Path.GetFileNameWithoutExtension(file) + ".png" : Path.GetFileName(file);
            string target = WebPath + "images" + Path.DirectorySeparatorChar + name;
            if (PageObject.m_masks.Count == 0) File.Copy(file, target, true);
            else using (var bmp = MaskedImage(file)) bmp.Save(target, System.Drawing.Imaging.ImageFormat.Png);
            return "background-image:url('images/" + name + "');";
        }

        /// <summary>A mask image is painted where its pixel is neither transparent nor white; it is stretched to the image's size. A grey-value mask ("Value:N") is not drawn.</summary>
        private System.Drawing.Bitmap MaskedImage(string file)
        {
            System.Drawing.Bitmap bmp;
            using (var img = System.Drawing.Image.FromFile(file)) bmp = new System.Drawing.Bitmap(img);
            foreach (var mask in PageObject.m_masks)
            {
                string maskFile = Local(FileToAbsolutePath(mask.Key));
                if (!File.Exists(maskFile)) continue;
                FindColorInPalette(mask.Value, out double _, out int r, out int g, out int b, out int _, -1);
                using (var img = System.Drawing.Image.FromFile(maskFile))
                using (var painted = new System.Drawing.Bitmap(img, bmp.Width, bmp.Height))
                    for (int y = 0; y < bmp.Height; y++)
                        for (int x = 0; x < bmp.Width; x++)
                        {
                            var p = painted.GetPixel(x, y);
                            if (p.A > 0 && (p.R & p.G & p.B) != 255)
                                bmp.SetPixel(x, y, System.Drawing.Color.FromArgb(bmp.GetPixel(x, y).A, r, g, b));
                        }
            }
            return bmp;
        }
    }

    /// <summary>One object placed on the page: its name, plug-in, geometry and the plug-in instance.</summary>
    public partial class CLMObject : ILMObject
    {
        private readonly CLMKernel m_kernel;

        public CLMObject(CLMKernel kernel, string dllname, string objectname)
        {
            m_kernel = kernel;
            this.dllname = dllname;
            this.objectname = objectname;
        }

        public string dllname { get; set; }
        public string objectname { get; set; }
        public int x { get; set; }
        public int y { get; set; }
        public int w { get; set; }
        public int h { get; set; }
        public CLMManageObject ManageObject { get; set; }

        public void GetKernel(out object kernel) => kernel = m_kernel;
    }
}
