// Stand-in for the host's kernel (continued): the page object, the undo list, the palette,
// settings and the host notifications that the parts call.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using KernelManageObject;

namespace LMHypKernelWrp11
{
    public partial class CLMKernel
    {
        public CLMKernel()
        {
            PageObject = new LMHypPageWRP11.CLMPage(this) { w = 800, h = 600 };
        }

        /// <summary>The page itself, an object named "Page".</summary>
        public LMHypPageWRP11.CLMPage PageObject { get; }

        /// <summary>The page's script: the handlers that the action and roll-over tabs write.</summary>
        public string LMScript { get; set; } = "";

        /// <summary>Raised whenever an object, the palette or the script changed and the page needs redrawing.</summary>
        public event EventHandler Changed;
        private void RaiseChanged() => Changed?.Invoke(this, EventArgs.Empty);

        public string GetPageObjectName() => PageObject.objectname;
        public void GetWH(out int w, out int h) { w = PageObject.w; h = PageObject.h; }
        public void GetDefaultPosition(out int x, out int y, out int w, out int h) { x = 10; y = 10; w = 100; h = 100; }

        public void GetObjectFromName(string name, out object obj)
        {
            obj = name == PageObject.objectname ? PageObject : (object)Objects.FirstOrDefault(o => o.objectname == name);
        }

        /// <summary>-1 (True) when an object of that name is on the page.</summary>
        public int IsObjectNameExist(string name) => name == PageObject.objectname || Objects.Any(o => o.objectname == name) ? -1 : 0;

        public void NotifyObjectNameChanged(string oldName, string newName)
        {
            var obj = Objects.FirstOrDefault(o => o.objectname == oldName);
            if (obj == null) return;
            obj.ObjectNameChanged(oldName, newName);
            obj.objectname = newName;
            RaiseChanged();
        }

        public void GetListObjectName(out string[] names) => names = Objects.Select(o => o.objectname).ToArray();

        /// <summary>Entry 0 is the page; then the objects with their type, position and no native image.</summary>
        public void GetListObjectNameFull(out string[] names, out int[] a, out int[] b, out int[] handles, int imageWidth, int imageHeight)
        {
            var all = new[] { (CLMObject)PageObject }.Concat(Objects).ToList();
            names = all.Select(o => o.objectname).ToArray();
            a = all.Select(o => o.x).ToArray();
            b = all.Select(o => o.y).ToArray();
            handles = new int[all.Count];
        }

        public int GetNSelect() => Objects.Count(o => o.IsSelected);
        public void UnSelectAll() { foreach (var o in Objects) o.IsSelected = false; }
        public void GetObjectWrapped(out int handle) => handle = GetHashCode();

        public string GetCurrentPageFilename() => PageFilename;
        public string GetCurrentTitlePage() => PageObject.Title;

        // Host notifications: the editor redraws the page.
        /// <summary>
        /// The object is drawn anew after a change of its properties, or of its size when its size
        /// differs from the one it was last drawn at (once: a redraw that reports its own change
        /// stops here).
        /// </summary>
        public void ReflectSizeChange(string name) => Reflect(name, false);
        public void ReflectPropertyChange(string name) => Reflect(name, true);

        private void Reflect(string name, bool always)
        {
            var obj = Objects.FirstOrDefault(o => o.objectname == name);
            var size = obj == null ? Size.Empty : new Size(obj.w, obj.h);
            bool sized = obj != null && m_regeneratedSize.TryGetValue(name, out Size last) && last == size;
            if (obj?.ManageObject != null && (always || !sized) && m_regenerating.Add(name))
            {
                m_regeneratedSize[name] = size;
                try { obj.ManageObject.ReGenerate(); }
                finally { m_regenerating.Remove(name); }
            }
            RaiseChanged();
        }
        private readonly HashSet<string> m_regenerating = new HashSet<string>();
        private readonly Dictionary<string, Size> m_regeneratedSize = new Dictionary<string, Size>();
        public void PlaceFloatingBoxs() => RaiseChanged();
        public void ForceEventObjectModified() => RaiseChanged();
        public void RegenerateObjects()
        {
            foreach (var o in Objects) o.ManageObject?.ReGenerate();
            RaiseChanged();
        }
        public void SetFocus() { }
        public void DeactivateEvent() { }
        public void SetSilent(int silent) { }
        public void SetExtent(int x, int y, int w, int h) { PageObject.w = w; PageObject.h = h; }

        /// <summary>Objects whose names are listed start hidden: a roll-over shows them.</summary>
        public void HideVisibleStateToObjects(string[] names)
        {
            foreach (var o in Objects.Where(o => names != null && names.Contains(o.objectname))) o.IsInitialyVisible = false;
            RaiseChanged();
        }

        // ---- Undo: each push records how to put things back; a mark groups pushes into one step.
        private readonly List<List<Action>> m_undo = new List<List<Action>>();
        private List<Action> m_group;

        public int UndoCount => m_undo.Count;

        private void Push(Action restore)
        {
            if (m_group != null) { m_group.Add(restore); return; }
            m_undo.Add(new List<Action> { restore });
        }

        public void UndoPropertyMarkBegin(bool b) { if (m_group == null) m_group = new List<Action>(); }
        public void UndoPropertyMarkEnd(bool b)
        {
            if (m_group != null && m_group.Count > 0) m_undo.Add(m_group);
            m_group = null;
        }

        /// <summary>Takes back the last step.</summary>
        public bool Undo()
        {
            if (m_undo.Count == 0) return false;
            var step = m_undo[m_undo.Count - 1];
            m_undo.RemoveAt(m_undo.Count - 1);
            for (int i = step.Count - 1; i >= 0; i--) step[i]();
            RegenerateObjects();
            return true;
        }

        /// <summary>Records the object's placement and the records its Save writes.</summary>
        public void PushUndoModifyObject(CLMObject obj, bool b)
        {
            if (obj == null) return;
            var snap = obj.Snapshot();
            var manage = obj.ManageObject;
            string records = null;
            if (manage != null)
            {
                var sb = new System.Text.StringBuilder();
                var fio = KernFileIO.KernFileIO.ToRecords(sb);
                manage.Save(fio);
                fio.Close();
                records = sb.ToString();
            }
            Push(() =>
            {
                obj.RestoreFrom(snap);
                if (manage != null) manage.Load(KernFileIO.KernFileIO.FromRecords(records));
            });
        }

        public void PushUndoLink(CLMBranch branch, bool b)
        {
            var copy = new CLMBranch();
            branch.CopyTo(copy);
            Push(() => copy.CopyTo(branch));
        }

        private void PushUndoProperty(string objectName, string property, object value)
        {
            Push(() =>
            {
                GetObjectFromName(objectName, out object obj);
                var p = obj?.GetType().GetProperty(property, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
                if (p != null && p.CanWrite) p.SetValue(obj, Convert.ChangeType(value, p.PropertyType));
            });
        }

        public void PushUndoPropertyBSTR(string objectName, string property, string value, bool b) => PushUndoProperty(objectName, property, value);
        public void PushUndoPropertyBoolean(string objectName, string property, bool value, bool b) => PushUndoProperty(objectName, property, value);
        public void PushUndoPropertyDouble(string objectName, string property, double value, bool b) => PushUndoProperty(objectName, property, value);
        public void PushUndoPropertyLong(string objectName, string property, int value, bool b) => PushUndoProperty(objectName, property, value);

        public void PushUndoScript(bool b)
        {
            string script = LMScript;
            Push(() => LMScript = script);
        }

        public void PushUndoPalette(bool b)
        {
            var palette = m_palette.Select(c => c.Clone()).ToList();
            Push(() => { m_palette.Clear(); m_palette.AddRange(palette); });
        }

        public void PushUndoPageChange()
        {
            var snap = PageObject.Snapshot();
            Push(() => PageObject.RestoreFrom(snap));
        }

        // ---- Settings and application data.
        public void GetRegKeyBase(out string key) => key = "Software\\HostKernel\\";
        public void GetApplicationData(string key, out string value) => value = m_appData.TryGetValue(key, out string v) ? v : "";
        public void SetApplicationData(string key, string value) => m_appData[key] = value;
        public void GetAppliactionLanguage(out string lang) => lang = "en-US";

        private int[] m_customColors = new int[16];
        public void GetCustomColors(out int[] colors) => colors = (int[])m_customColors.Clone();
        public void SetCustomColors(int[] colors) => m_customColors = (int[])colors.Clone();

        /// <summary>The heading styles H1..H6 of the page's template.</summary>
        public readonly string[] GlobalHn = new string[7];
        public void SetGlobalHn(int n, string value) => GlobalHn[n] = value;

        /// <summary>The appearance effects an object can have, by id (the General tab leaves out 1-15, 23, 28 and 29).</summary>
        public void GetListEffectApp(out int[] ids, out string[] names)
        {
            ids = new[] { 0, 16, 17, 18 };
            names = new[] { "None", "Fade", "Slide", "Zoom" };
        }

        /// <summary>The frames an object can have: none, or a plain border.</summary>
        public void GetListBorderFrames(out string[] physNames, out string[] logicNames, out string[] paths, out string[] extensions)
        {
            physNames = new[] { "", "border" };
            logicNames = new[] { "None", "Border" };
            paths = new[] { "", "" };
            extensions = new[] { "", "" };
        }

        /// <summary>Draws the appearance effect's preview in a window: the effect's name.</summary>
        public void DrawEffectApp(IntPtr handle, int id, bool start)
        {
            using (var g = Graphics.FromHwnd(handle))
            {
                GetListEffectApp(out int[] ids, out string[] names);
                g.Clear(Color.White);
                int i = Array.IndexOf(ids, id);
                g.DrawString(i >= 0 ? names[i] : "", SystemFonts.DefaultFont, Brushes.Black, 2, 2);
            }
        }

        /// <summary>The built-in actions a link can run instead of leading to a page (id 4, the smart object, is not offered).</summary>
        public void GetListGadget(out int[] ids, out string[] labels)
        {
            ids = new[] { 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12 };
            labels = new[] { "Print the page", "Add to favourites", "Send the page by e-mail", "Smart object", "Previous page", "Next page",
                "Home page", "Close the window", "Reload the page", "Full screen", "Top of the page", "Site map" };
        }

        public string FileToRelatifPathWeb(string path)
        {
            string web = WebPath != "" ? WebPath : ScnPath;
            return path.StartsWith(web, StringComparison.OrdinalIgnoreCase) ? path.Substring(web.Length).Replace('\\', '/') : path;
        }

        /// <summary>Whether the page is a mobile (jQuery Mobile) page: its export links wc-jquerymobile.</summary>
        public bool Mobile { get; set; }

        // ---- Other kernels and pages.
        public void Initialise(IntPtr handle, string a, string b, string exePath, string c, string d, string e, int f, int mobile, object versionTag, int g)
        {
            ScnPath = Path.GetDirectoryName(exePath) + Path.DirectorySeparatorChar;
            Mobile = mobile != 0;
        }

        public void LoadFile(string path) => LoadPage(path);
        public void ClearLoadedFile() { Objects.Clear(); PageFilename = ""; }
        public void Dispose() => ClearLoadedFile();

        /// <summary>A kernel of its own on another page file of the project, created empty when it does not exist yet.</summary>
        public CLMKernel GetTempKernel(string pagename)
        {
            var k = new CLMKernel { ScnPath = ScnPath, PageFilename = pagename };
            if (File.Exists(pagename)) k.LoadPage(pagename);
            return k;
        }

        /// <summary>Creates a page file from a template page file, with its title.</summary>
        public bool CreatePageFromTemplate(CLMKernel kernel, string pagename, string template, string title, int flag)
        {
            var k = GetTempKernel(template);
            k.PageObject.Title = title;
            Directory.CreateDirectory(Path.GetDirectoryName(pagename));
            k.SavePage(pagename);
            return true;
        }

        /// <summary>The host's "page saved" event: a page file of the project was written (the editor redraws).</summary>
        public void SendEventSave(string pagename) => RaiseChanged();

        /// <summary>
        /// The project's temp folder, where the preview pages are written, with the script and style
        /// folders of the program (wc-jquery, wc-jquerymobile) that they include.
        /// </summary>
        public void SetupjQTempDir()
        {
            Directory.CreateDirectory(ScnPath + "temp");
            foreach (string folder in new[] { "wc-jquery", "wc-jquerymobile" })
                CopyProgramFolder(folder, ScnPath + "temp" + Path.DirectorySeparatorChar + folder);
        }

        /// <summary>Copies a folder that ships beside the program, if there is one.</summary>
        internal static void CopyProgramFolder(string folder, string destination)
        {
            string source = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, folder);
            if (!Directory.Exists(source)) return;
            foreach (string file in Directory.GetFiles(source, "*", SearchOption.AllDirectories))
            {
                string target = Path.Combine(destination, file.Substring(source.Length + 1));
                Directory.CreateDirectory(Path.GetDirectoryName(target));
                File.Copy(file, target, true);
            }
        }
    }
}
