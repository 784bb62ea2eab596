// Stand-in for the host's object wrapper (CLMObject): an object's placement and page settings,
// as the host's kernel keeps them, with the members the parts call.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;

namespace LMHypKernelWrp11
{
    /// <summary>The object wrapper's interface: its layout settings.</summary>
    public interface ILMObject
    {
        bool IsMaximize { get; set; }
        int floating { get; set; }
        bool autoheight { get; set; }
        int IsFullWidth { get; set; }
        int DockInParent { get; set; }
    }

    public partial class CLMObject
    {
        public int floating { get; set; }
        public int clear { get; set; }
        public int display { get; set; }
        public int IsChildsAlign { get; set; }
        public int DockInParent { get; set; }
        public int IsFullWidth { get; set; }
        public int IsBlockedX { get; set; }
        public bool IsCanBeParent { get; set; } = true;
        public bool autoheight { get; set; }
        public int min_height { get; set; }
        public int margin { get; set; }
        public int margin_top { get; set; }
        public int margin_right { get; set; }
        public int margin_bottom { get; set; }
        public int margin_left { get; set; }
        public int padding { get; set; }
        public int padding_top { get; set; }
        public int padding_right { get; set; }
        public int padding_bottom { get; set; }
        public int padding_left { get; set; }
        public int prev_w { get; set; }
        public int prev_h { get; set; }
        public bool IsMaximize { get; set; }
        public bool IsInitialyVisible { get; set; } = true;
        public bool PublishOnInternet { get; set; } = true;
        public double DelayApp { get; set; }
        public double DelayDisp { get; set; }
        public int EffectAppId { get; set; }
        public string BorderFrame { get; set; } = "";
        public string TextToolTip { get; set; } = "";
        public bool IsGroupOpen { get; set; } = true;
        public bool IsSelected { get; set; }
        public bool IsVirtual { get; set; }
        public bool SupportsAlternate { get; set; } = true;
        public bool SupportsApparition { get; set; }
        public bool SupportsFrame { get; set; } = true;

        /// <summary>The page object itself is the root; placed objects are not.</summary>
        public bool IsRoot => Kernel != null && Kernel.PageObject == this;

        /// <summary>The name of the object this one is placed in; "" when on the page.</summary>
        public string ParentName { get; set; } = "";

        internal CLMKernel Kernel => m_kernel;

        public int NBranch => 1;
        private readonly CLMBranch m_branch = new CLMBranch();
        public void GetBranch(int index, out CLMBranch branch)
        {
            m_branch.SetKernel(m_kernel);
            branch = m_branch;
        }

        private readonly CLMToolTip m_toolTip = new CLMToolTip();
        /// <summary>The tooltip shows the object's alternate text.</summary>
        public void GetToolTip(out CLMToolTip tip)
        {
            m_toolTip.Message = TextToolTip;
            tip = m_toolTip;
        }

        public string Info() => dllname + " " + objectname + " (" + x + ", " + y + ", " + w + " x " + h + ")";

        public int ChildCount() => m_kernel.Objects.Count(o => o.ParentName == objectname);

        public void GetChildsName(out string[] names) => names = m_kernel.Objects.Where(o => o.ParentName == objectname).Select(o => o.objectname).ToArray();

        public CLMObject GetParentObject() => m_kernel.Objects.FirstOrDefault(o => o.objectname == ParentName) ?? m_kernel.PageObject;

        public void GetDefaultWH(out int dw, out int dh)
        {
            int ww = w, hh = h;
            ManageObject?.GetDefaultWH(ref ww, ref hh);
            dw = ww;
            dh = hh;
        }

        /// <summary>The box with its margins: x and y move out by the left and top margins, w and h grow by both.</summary>
        public void CalculElementToFullSize(int ix, int iy, int iw, int ih, out int fx, out int fy, out int fw, out int fh)
        {
            fx = x - margin_left;
            fy = y - margin_top;
            fw = w + margin_left + margin_right;
            fh = h + margin_top + margin_bottom;
        }

        public void CalculFullSizeToElement(int fx, int fy, int fw, int fh, out int ex, out int ey, out int ew, out int eh)
        {
            ex = fx + margin_left;
            ey = fy + margin_top;
            ew = fw - margin_left - margin_right;
            eh = fh - margin_top - margin_bottom;
        }

        /// <summary>The script events and actions an object offers: its own when it sets them (SetEventsNameDescription), else the mouse and load events.</summary>
        private static readonly string[] s_events = { "OnClick", "OnMouseOver", "OnMouseOut", "OnLoad" };
        private static readonly string[] s_actions = { "Show();", "Hide();" };
        public void GetEventsName(out string[] names) => names = (string[])(EventsName ?? s_events).Clone();
        public void GetEventsDescription(out string[] names) => names = (string[])(EventsDescription ?? new[] { "Click", "Mouse over", "Mouse out", "Page loaded" }).Clone();
        public void GetActionsName(out string[] names) => names = (string[])(ActionsName ?? s_actions).Clone();
        public void GetActionsDescription(out string[] names) => names = (string[])(ActionsDescription ?? new[] { "Show", "Hide" }).Clone();

        /// <summary>No native bitmap handle is made here: 0, and the lists show the name alone.</summary>
        public int GetThumnail(int tw, int th) => 0;
        public void RefreshThumnail() { }

        /// <summary>The objects placed in it follow the new name.</summary>
        public void ObjectNameChanged(string oldName, string newName)
        {
            foreach (var o in m_kernel.Objects.Where(o => o.ParentName == oldName)) o.ParentName = newName;
        }

        internal CLMObject Snapshot() => (CLMObject)MemberwiseClone();

        /// <summary>The object's settings that the shared tabs edit (not its name, type or geometry), as the page file keeps them.</summary>
        private static readonly Dictionary<string, PropertyInfo> s_savedFields = typeof(CLMObject).GetProperties().Where(p => p.CanWrite && p.CanRead
            && new[] { typeof(bool), typeof(int), typeof(double), typeof(string) }.Contains(p.PropertyType)
            && !new[] { "dllname", "objectname", "x", "y", "w", "h", "IsSelected" }.Contains(p.Name)).ToDictionary(p => p.Name);

        /// <summary>A count, then one "name=value" record a field.</summary>
        internal void SaveFields(KernFileIO.KernFileIO fio)
        {
            fio.WriteString(s_savedFields.Count.ToString());
            foreach (var p in s_savedFields.Values) fio.WriteString(p.Name + "=" + Convert.ToString(p.GetValue(this), CultureInfo.InvariantCulture));
        }

        /// <summary>Reads the records that SaveFields wrote.</summary>
        internal static List<string> ReadFields(KernFileIO.KernFileIO fio)
        {
            string s = null;
            fio.LoadStringW(ref s);
            var records = new List<string>();
            for (int n = int.Parse(s); n > 0 && fio.LoadStringW(ref s); n--) records.Add(s);
            return records;
        }

        /// <summary>Sets the fields that ReadFields read; a field this object no longer has is skipped.</summary>
        internal void ApplyFields(List<string> records)
        {
            foreach (string s in records)
            {
                int eq = s.IndexOf('=');
                if (s_savedFields.TryGetValue(s.Substring(0, eq), out PropertyInfo p))
                    p.SetValue(this, Convert.ChangeType(s.Substring(eq + 1), p.PropertyType, CultureInfo.InvariantCulture));
            }
        }

        internal void RestoreFrom(CLMObject s)
        {
            foreach (var p in typeof(CLMObject).GetProperties().Where(p => p.CanWrite))
                p.SetValue(this, p.GetValue(s));
        }
    }
}
