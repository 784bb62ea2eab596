// Stand-in for the host's page wrapper (LMHypPageWRP11.CLMPage: the page's background colour,
// background image and its colour masks) and menu wrapper (LMHYPMENUWRP11: CLMMenu, CLMMenuItem,
// CLMMenuProps, CLMLabel, CLMMenuFrame): the members the page background dialog (007) and the
// menu editor (009) call. The menu keeps its look, frame, sizing and items in memory, lays them
// out and draws them; its template file (MenuFilename) holds the same state as JSON.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using LitJson;
using LMHypKernelWrp11;

namespace LMHypPageWRP11
{
    public partial class CLMPage
    {
        /// <summary>The page's background colour: a palette name (GlobalColor1 ...) or a colour string FindColorInPalette reads.</summary>
        public string BGColor { get; set; } = "Color6";
        /// <summary>The page's background image ("" for none).</summary>
        public string BackgroundFile { get; set; } = "";

        /// <summary>The image the masks recolour, and the masks: each a mask image with the palette colour it is painted in.</summary>
        internal string m_maskSource = "";
        internal List<KeyValuePair<string, string>> m_masks = new List<KeyValuePair<string, string>>();

        public void GetNMasks(out int n) => n = m_masks.Count;
        public void GetMask(int index, out string filename, out string colorName)
        {
            filename = m_masks[index].Key;
            colorName = m_masks[index].Value;
        }
        public void AddMask(string filename, string colorName) => m_masks.Add(new KeyValuePair<string, string>(filename, colorName));
        public void ClearMasks() => m_masks.Clear();
        public void GetMaskSource(out string source) => source = m_maskSource;
        public void SetMaskSource(string source) => m_maskSource = source ?? "";
    }
}

namespace LMHypKernelWrp11
{
    public partial class CLMObject
    {
        /// <summary>The object's type: the plug-in (or host object) it is made of.</summary>
        public string GetTypeOf() => dllname;

        /// <summary>A copy of the object that is on no page.</summary>
        public virtual object Duplicate() => Snapshot();
    }

    public partial class CLMKernel
    {
        /// <summary>The page keeps its background and masks besides its placement: undo puts all of them back.</summary>
        public void PushUndoModifyObject(LMHypPageWRP11.CLMPage page, bool b)
        {
            var snap = page.Snapshot();
            string bg = page.BGColor, file = page.BackgroundFile, source = page.m_maskSource;
            var masks = page.m_masks.ToList();
            Push(() =>
            {
                page.RestoreFrom(snap);
                page.BGColor = bg;
                page.BackgroundFile = file;
                page.m_maskSource = source;
                page.m_masks = masks.ToList();
            });
        }

        /// <summary>A menu keeps its settings and items besides its placement: undo puts all of them back.</summary>
        public void PushUndoModifyObject(LMHYPMENUWRP11.CLMMenu menu, bool b)
        {
            var snap = menu.Snapshot();
            string json = menu.SaveJson();
            Push(() =>
            {
                menu.RestoreFrom(snap);
                menu.LoadJson(json);
            });
        }

        public void PushUndoModifyObject(LMHYPMENUWRP11.CLMMenu menu) => PushUndoModifyObject(menu, false);

        /// <summary>The Edit Undo command.</summary>
        public void UndoClick() => Undo();

        /// <summary>Places a new menu on the page ("Menu1", "Menu2" ...) with three items; its plug-in draws, saves and exports it.</summary>
        public LMHYPMENUWRP11.CLMMenu AddMenu(KernelManageObject.CLMManageObject manage, int x = 10, int y = 10)
        {
            int n = 1;
            while (IsObjectNameExist("Menu" + n) != 0) n++;
            var menu = (LMHYPMENUWRP11.CLMMenu)WrapperFactory(this, "LMMENU.DLL", "Menu" + n);
            menu.x = x;
            menu.y = y;
            menu.ManageObject = manage;
            manage?.Init(menu);
            menu.RecalcWH();
            Objects.Add(menu);
            manage?.ReGenerate();
            RaiseChanged();
            return menu;
        }

        /// <summary>The menus of the page, numbered from 1.</summary>
        public int GetMenuNo() => Objects.OfType<LMHYPMENUWRP11.CLMMenu>().Count();
        public string GetMenuName(int n) => Objects.OfType<LMHYPMENUWRP11.CLMMenu>().ElementAt(n - 1).objectname;

        /// <summary>
        /// The kernel's font chooser for a menu label: a font dialog on the label behind the
        /// handle, with its colour; the custom colours go in and come back. Nonzero when chosen.
        /// </summary>
        public int LMChooseFontMenuV4(IntPtr owner, long fontHandle, ref int[] customColors, ref int red, ref int green, ref int blue, string lang, string slang)
        {
            var label = LMHYPMENUWRP11.CLMLabel.FromHandle(fontHandle);
            using (var dlg = new FontDialog { ShowColor = true, Font = label.GetFont(), Color = Color.FromArgb(red, green, blue) })
            {
                var window = owner == IntPtr.Zero ? null : Control.FromHandle(owner);
                if (dlg.ShowDialog(window) != DialogResult.OK) return 0;
                label.SetFont(dlg.Font);
                red = dlg.Color.R;
                green = dlg.Color.G;
                blue = dlg.Color.B;
                return 1;
            }
        }
    }
}

namespace LMScriptParserPrj11
{
    /// <summary>The script parser's coclass name.</summary>
    public class CLMScriptParser10Class : CLMScriptParser10
    {
    }
}

namespace LMHYPMENUWRP11
{
    public static class CLMMenuFrame
    {
        public const int gc_FRAME_NONE = 0;
        public const int gc_FRAME_SIMPLE = 1;
        public const int gc_FRAME_3D = 2;
    }

    /// <summary>How a menu or an item looks in one state (normal or mouse over).</summary>
    public class CLMMenuProps
    {
        /// <summary>Text alignment in the item (LanneTec's position codes).</summary>
        public int Position { get; set; }
        /// <summary>Text style: 0 engraved, 1 none, 2 embossed.</summary>
        public int Style { get; set; } = 1;
        public int OffsetX { get; set; }
        public int OffsetY { get; set; }
        public string BmpFilename { get; set; } = "";
        /// <summary>The font as "height,width,escapement,orientation,weight,italic,underline,strikeout,...,face".</summary>
        public string FontStr { get; set; } = "-13,0,0,0,400,0,0,0,0,3,2,0,34,0,0,0,Arial";
        /// <summary>Colours as "r, g, b".</summary>
        public string TextColorStr { get; set; } = "0, 0, 0";
        public string BgColorStr { get; set; } = "230, 230, 230";
        public bool BgColorInvisible { get; set; }
        public string FrameColorStr { get; set; } = "0, 0, 0";
        public bool FrameColorInvisible { get; set; }
        public int FrameWidth { get; set; } = 1;
        public int CropLeft { get; set; }
        public int CropTop { get; set; }
        public int CropRight { get; set; }
        public int CropBottom { get; set; }

        internal static Color Parse(string rgb)
        {
            var p = (rgb ?? "").Split(',').Select(s => int.TryParse(s.Trim(), out int v) ? Math.Max(0, Math.Min(255, v)) : 0).ToArray();
            return p.Length >= 3 ? Color.FromArgb(p[0], p[1], p[2]) : Color.Black;
        }
        internal static string Format(int r, int g, int b) => r + ", " + g + ", " + b;

        public void GetBackgroundColor(out int r, out int g, out int b, out bool invisible)
        {
            var c = Parse(BgColorStr);
            r = c.R; g = c.G; b = c.B;
            invisible = BgColorInvisible;
        }
        public void SetBackgroundColor(int r, int g, int b, bool invisible)
        {
            BgColorStr = Format(r, g, b);
            BgColorInvisible = invisible;
        }
        public void GetFrameColor(out int r, out int g, out int b, out bool invisible)
        {
            var c = Parse(FrameColorStr);
            r = c.R; g = c.G; b = c.B;
            invisible = FrameColorInvisible;
        }
        public void SetFrameColor(int r, int g, int b, bool invisible)
        {
            FrameColorStr = Format(r, g, b);
            FrameColorInvisible = invisible;
        }

        /// <summary>The part of the image used (inclusive); the whole image when none was set.</summary>
        public void GetCropRgn(out int left, out int top, out int right, out int bottom)
        {
            left = CropLeft; top = CropTop; right = CropRight; bottom = CropBottom;
            if (right == 0 && bottom == 0 && File.Exists(BmpFilename))
                using (var img = Image.FromFile(BmpFilename)) { right = img.Width - 1; bottom = img.Height - 1; }
        }

        /// <summary>The label: the font and text colour of these props.</summary>
        public void GetLabel(out CLMLabel label) => label = new CLMLabel(this);

        public CLMMenuProps Clone() => (CLMMenuProps)MemberwiseClone();

        /// <summary>The font that FontStr describes.</summary>
        public Font GetFont()
        {
            var p = (FontStr ?? "").Split(',');
            int Num(int i) => i < p.Length && int.TryParse(p[i], out int v) ? v : 0;
            float size = Math.Max(1, Math.Abs(Num(0)));
            var style = (Num(4) >= 700 ? FontStyle.Bold : 0) | (Num(5) != 0 ? FontStyle.Italic : 0) | (Num(6) != 0 ? FontStyle.Underline : 0);
            return new Font(p.Length > 1 ? p[p.Length - 1] : "Arial", size, style, GraphicsUnit.Pixel);
        }
    }

    /// <summary>The text of a menu state: its font (reached through a handle, as the kernel's font chooser takes it) and colour.</summary>
    public class CLMLabel
    {
        private static readonly Dictionary<long, CLMLabel> s_handles = new Dictionary<long, CLMLabel>();
        private static long s_next = 1;
        private readonly CLMMenuProps m_props;

        public CLMLabel() : this(new CLMMenuProps()) { }
        internal CLMLabel(CLMMenuProps props) { m_props = props; }

        internal static CLMLabel FromHandle(long handle) => s_handles[handle];

        /// <summary>A handle to the label's font.</summary>
        public void getFont(out long handle)
        {
            handle = s_next++;
            s_handles[handle] = this;
        }

        public void getTextColor(out int red, out int green, out int blue, out bool black)
        {
            var c = CLMMenuProps.Parse(m_props.TextColorStr);
            red = c.R; green = c.G; blue = c.B;
            black = c.R == 0 && c.G == 0 && c.B == 0;
        }

        public void setTextColor(int red, int green, int blue, bool black) => m_props.TextColorStr = CLMMenuProps.Format(red, green, blue);

        internal Font GetFont() => m_props.GetFont();

        internal void SetFont(Font font)
        {
            int px = (int)Math.Round(font.SizeInPoints * 96 / 72);
            m_props.FontStr = "-" + px + ",0,0,0," + (font.Bold ? 700 : 400) + "," + (font.Italic ? 1 : 0) + "," + (font.Underline ? 1 : 0) + "," + (font.Strikeout ? 1 : 0) + ",0,3,2,0,34,0,0,0," + font.Name;
        }
    }

    /// <summary>One entry of a menu: its captions, link, tooltip and (when it overrides the menu's) look.</summary>
    public class CLMMenuItem
    {
        public string LogicalName { get; set; } = "";
        public string CaptionNormal { get; set; } = "";
        public string CaptionRollover { get; set; } = "";
        /// <summary>The item uses its own props instead of the menu's.</summary>
        public bool IsOverride { get; set; }
        /// <summary>Over the item, keep the normal text style / the normal colours and image.</summary>
        public bool UseNormalStyle { get; set; }
        public bool UseNormalLook { get; set; }
        public CLMMenuProps PropsNormal { get; private set; } = new CLMMenuProps();
        public CLMMenuProps PropsOver { get; private set; } = new CLMMenuProps();
        private CLMBranch m_branch = new CLMBranch();
        private CLMToolTip m_toolTip = new CLMToolTip();
        internal CLMMenu Menu;

        public void GetPropsNormal(out CLMMenuProps props) => props = PropsNormal;
        public void GetBranch(out CLMBranch branch)
        {
            object kernel = null;
            Menu?.GetKernel(out kernel);
            m_branch.SetKernel(kernel);
            branch = m_branch;
        }
        public void GetToolTip(out CLMToolTip tip) => tip = m_toolTip;

        /// <summary>The script events of an item: the mouse entering, leaving and clicking.</summary>
        public void GetEventsName(out string[] names) => names = new[] { "OnClick", "OnMouseEnter", "OnMouseLeave" };
        public void GetEventsDescription(out string[] names) => names = new[] { "Click", "Mouse enter", "Mouse leave" };

        internal CLMMenuItem Clone(CLMMenu menu)
        {
            var c = (CLMMenuItem)MemberwiseClone();
            c.Menu = menu;
            c.PropsNormal = PropsNormal.Clone();
            c.PropsOver = PropsOver.Clone();
            c.m_branch = new CLMBranch();
            m_branch.CopyTo(c.m_branch);
            c.m_toolTip = new CLMToolTip { Message = m_toolTip.Message };
            return c;
        }

        internal JsonData ToJson()
        {
            var j = new JsonData();
            j["LogicalName"] = LogicalName; j["CaptionNormal"] = CaptionNormal; j["CaptionRollover"] = CaptionRollover;
            j["IsOverride"] = IsOverride; j["UseNormalStyle"] = UseNormalStyle; j["UseNormalLook"] = UseNormalLook;
            j["LinkTo"] = m_branch.LinkTo; j["ToolTip"] = m_toolTip.Message;
            j["PropsNormal"] = JsonMapper.ToObject(JsonMapper.ToJson(PropsNormal));
            j["PropsOver"] = JsonMapper.ToObject(JsonMapper.ToJson(PropsOver));
            return j;
        }

        internal static CLMMenuItem FromJson(JsonData j, CLMMenu menu)
        {
            var item = new CLMMenuItem
            {
                Menu = menu, LogicalName = (string)j["LogicalName"], CaptionNormal = (string)j["CaptionNormal"], CaptionRollover = (string)j["CaptionRollover"],
                IsOverride = (bool)j["IsOverride"], UseNormalStyle = (bool)j["UseNormalStyle"], UseNormalLook = (bool)j["UseNormalLook"],
                PropsNormal = JsonMapper.ToObject<CLMMenuProps>(j["PropsNormal"].ToJson()), PropsOver = JsonMapper.ToObject<CLMMenuProps>(j["PropsOver"].ToJson()),
            };
            item.m_branch.LinkTo = (string)j["LinkTo"];
            item.m_toolTip.Message = (string)j["ToolTip"];
            return item;
        }
    }

    /// <summary>
    /// A menu placed on the page: horizontal (Orientation 0) or vertical, 2D (Style 0) or made of
    /// images (Style 1), with a frame (none, simple, 3D), root items sized to the largest item
    /// (sizingRoot 0), fixed (1) or each to its text (2), and the look of its items normal and
    /// under the mouse.
    /// </summary>
    public class CLMMenu : CLMObject
    {
        public const int gc_LARGEST_SIZE = 0;
        public const int gc_FIXED_SIZE = 1;
        public const int gc_VARIABLE_SIZE = 2;

        public CLMMenu(CLMKernel kernel, string name) : base(kernel, "LMMENU.DLL", name) { }

        public int Orientation { get; set; }
        public int Style { get; set; }
        public int frameStyle { get; set; } = CLMMenuFrame.gc_FRAME_SIMPLE;
        public int frameWidth { get; set; } = 1;
        public int sizingRoot { get; set; }
        public int sizingSub { get; set; }
        public int widthRoot { get; set; } = 100;
        public int heightRoot { get; set; } = 24;
        public int widthSub { get; set; } = 120;
        public int heightSub { get; set; } = 22;
        public int subOffsetX { get; set; }
        public int subOffsetY { get; set; }
        public int autoOpenRollOver { get; set; }
        public string MenuFilename { get; set; } = "";
        public bool UseNormalStyle { get; set; }
        public bool UseNormalLook { get; set; }
        private string m_frameColor = "0, 0, 0";
        private bool m_frameDefault;
        private CLMMenuProps m_propsNormal = new CLMMenuProps();
        private CLMMenuProps m_propsOver = new CLMMenuProps { BgColorStr = "180, 200, 240" };
        private List<CLMMenuItem> m_items = new List<CLMMenuItem>();

        public void GetFrameColor(out int r, out int g, out int b, out bool useDefault)
        {
            var c = CLMMenuProps.Parse(m_frameColor);
            r = c.R; g = c.G; b = c.B;
            useDefault = m_frameDefault;
        }
        public void SetFrameColor(int r, int g, int b, bool useDefault)
        {
            m_frameColor = CLMMenuProps.Format(r, g, b);
            m_frameDefault = useDefault;
        }

        public void GetPropsNormal(out CLMMenuProps props) => props = m_propsNormal;
        public void GetPropsMouseOver(out CLMMenuProps props) => props = m_propsOver;
        public void GetMenuItemsCount(out int n) => n = m_items.Count;
        public void GetMenuItem(int index, out CLMMenuItem item) => item = m_items[index];

        /// <summary>A new item at the end, named "Item1", "Item2" ... (the first free name).</summary>
        public CLMMenuItem AddMenuItem(string caption)
        {
            int n = 1;
            while (m_items.Any(i => i.LogicalName == "Item" + n)) n++;
            var item = new CLMMenuItem { Menu = this, LogicalName = "Item" + n, CaptionNormal = caption, CaptionRollover = caption };
            m_items.Add(item);
            return item;
        }
        public void RemoveMenuItem(int index) => m_items.RemoveAt(index);
        /// <summary>Moves an item to another place in the list.</summary>
        public void MoveMenuItem(int from, int to)
        {
            var item = m_items[from];
            m_items.RemoveAt(from);
            m_items.Insert(to, item);
        }

        /// <summary>A copy of the menu that is on no page: changes to it stay there until CopyTo.</summary>
        public override object Duplicate()
        {
            var copy = new CLMMenu(Kernel, objectname);
            CopyTo(copy);
            return copy;
        }

        /// <summary>Gives another menu this one's settings and items (not its name or place).</summary>
        public void CopyTo(CLMMenu other)
        {
            other.LoadJson(SaveJson());
            other.m_items = m_items.Select(i => i.Clone(other)).ToList();
        }

        public void Dispose() { }

        /// <summary>The menu's settings and items as JSON: its template file and page record.</summary>
        public string SaveJson()
        {
            var j = new JsonData();
            foreach (var p in new[] { "Orientation", "Style", "frameStyle", "frameWidth", "sizingRoot", "sizingSub", "widthRoot", "heightRoot", "widthSub", "heightSub", "subOffsetX", "subOffsetY", "autoOpenRollOver" })
                j[p] = (int)GetType().GetProperty(p).GetValue(this);
            j["MenuFilename"] = MenuFilename;
            j["UseNormalStyle"] = UseNormalStyle; j["UseNormalLook"] = UseNormalLook;
            j["FrameColor"] = m_frameColor; j["FrameDefault"] = m_frameDefault;
            j["PropsNormal"] = JsonMapper.ToObject(JsonMapper.ToJson(m_propsNormal));
            j["PropsOver"] = JsonMapper.ToObject(JsonMapper.ToJson(m_propsOver));
            j["Items"] = new JsonData();
            j["Items"].SetJsonType(JsonType.Array);
            foreach (var i in m_items) j["Items"].Add(i.ToJson());
            return j.ToJson();
        }

        public void LoadJson(string json)
        {
            var j = JsonMapper.ToObject(json);
            foreach (var p in new[] { "Orientation", "Style", "frameStyle", "frameWidth", "sizingRoot", "sizingSub", "widthRoot", "heightRoot", "widthSub", "heightSub", "subOffsetX", "subOffsetY", "autoOpenRollOver" })
                GetType().GetProperty(p).SetValue(this, (int)j[p]);
            MenuFilename = (string)j["MenuFilename"];
            UseNormalStyle = (bool)j["UseNormalStyle"]; UseNormalLook = (bool)j["UseNormalLook"];
            m_frameColor = (string)j["FrameColor"]; m_frameDefault = (bool)j["FrameDefault"];
            m_propsNormal = JsonMapper.ToObject<CLMMenuProps>(j["PropsNormal"].ToJson());
            m_propsOver = JsonMapper.ToObject<CLMMenuProps>(j["PropsOver"].ToJson());
            m_items = new List<CLMMenuItem>();
            for (int i = 0; i < j["Items"].Count; i++) m_items.Add(CLMMenuItem.FromJson(j["Items"][i], this));
        }

        /// <summary>Writes the menu to its template file.</summary>
        public void SaveEx()
        {
            if (MenuFilename != "") File.WriteAllText(MenuFilename, SaveJson());
        }

        /// <summary>Reads the menu's look from its template file (a file not written by a menu leaves it as it is).</summary>
        public void LoadEx()
        {
            string file = MenuFilename;
            string text = File.Exists(file) ? File.ReadAllText(file) : "";
            if (!text.TrimStart().StartsWith("{")) return;
            LoadJson(text);
            MenuFilename = file;
        }

        /// <summary>The look an item has: its own props when it overrides the menu's.</summary>
        public CLMMenuProps GetItemProps(CLMMenuItem item, bool over) =>
            item.IsOverride ? (over ? item.PropsOver : item.PropsNormal) : (over ? m_propsOver : m_propsNormal);

        /// <summary>The root items' boxes, relative to the menu, inside its frame.</summary>
        public List<Rectangle> LayoutItems()
        {
            int border = frameStyle == CLMMenuFrame.gc_FRAME_NONE ? 0 : Math.Max(0, frameWidth);
            var sizes = new List<Size>();
            foreach (var item in m_items)
            {
                var props = GetItemProps(item, false);
                Size text;
                // Measured on a bitmap, not the display: an unattended run has none.
                using (var font = props.GetFont())
                using (var bmp = new Bitmap(1, 1))
                using (var g = Graphics.FromImage(bmp))
                    text = Size.Ceiling(g.MeasureString(item.CaptionNormal ?? "", font));
                if (Style == 1 && File.Exists(props.BmpFilename))
                    using (var img = Image.FromFile(props.BmpFilename)) text = img.Size;
                sizes.Add(new Size(text.Width + 12, text.Height + 8));
            }
            Size largest = sizes.Count == 0 ? Size.Empty : new Size(sizes.Max(s => s.Width), sizes.Max(s => s.Height));
            var boxes = new List<Rectangle>();
            int pos = border;
            foreach (var s in sizes)
            {
                var size = sizingRoot == gc_FIXED_SIZE ? new Size(widthRoot, heightRoot)
                    : sizingRoot == gc_VARIABLE_SIZE && Orientation == 0 ? new Size(s.Width, largest.Height) : largest;
                boxes.Add(Orientation == 0 ? new Rectangle(pos, border, size.Width, size.Height) : new Rectangle(border, pos, size.Width, size.Height));
                pos += Orientation == 0 ? size.Width : size.Height;
            }
            return boxes;
        }

        /// <summary>The menu's size: its root items in a row or column, with its frame.</summary>
        public void RecalcWH()
        {
            var boxes = LayoutItems();
            int border = frameStyle == CLMMenuFrame.gc_FRAME_NONE ? 0 : Math.Max(0, frameWidth);
            w = (boxes.Count == 0 ? 40 : boxes.Max(b => b.Right)) + border;
            h = (boxes.Count == 0 ? 20 : boxes.Max(b => b.Bottom)) + border;
        }

        /// <summary>Draws the menu with its root items in their normal look.</summary>
        public void Draw(Graphics g, int x0, int y0)
        {
            var boxes = LayoutItems();
            for (int i = 0; i < boxes.Count; i++)
            {
                var item = m_items[i];
                var props = GetItemProps(item, false);
                var box = boxes[i];
                box.Offset(x0, y0);
                if (Style == 1 && File.Exists(props.BmpFilename))
                    using (var img = Image.FromFile(props.BmpFilename)) g.DrawImage(img, box);
                else if (!props.BgColorInvisible)
                    using (var brush = new SolidBrush(CLMMenuProps.Parse(props.BgColorStr))) g.FillRectangle(brush, box);
                if (Style == 0 && !props.FrameColorInvisible && props.FrameWidth > 0)
                    using (var pen = new Pen(CLMMenuProps.Parse(props.FrameColorStr), props.FrameWidth)) g.DrawRectangle(pen, box.X, box.Y, box.Width - 1, box.Height - 1);
                using (var font = props.GetFont())
                    TextRenderer.DrawText(g, item.CaptionNormal ?? "", font, box, CLMMenuProps.Parse(props.TextColorStr), TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
            }
            if (frameStyle != CLMMenuFrame.gc_FRAME_NONE && frameWidth > 0)
            {
                var outer = new Rectangle(x0, y0, w - 1, h - 1);
                if (frameStyle == CLMMenuFrame.gc_FRAME_3D)
                    ControlPaint.DrawBorder3D(g, new Rectangle(x0, y0, w, h), Border3DStyle.Raised);
                else
                    using (var pen = new Pen(CLMMenuProps.Parse(m_frameColor), frameWidth) { Alignment = System.Drawing.Drawing2D.PenAlignment.Inset }) g.DrawRectangle(pen, outer);
            }
        }
    }
}
