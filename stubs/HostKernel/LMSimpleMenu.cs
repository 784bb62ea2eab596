// Stand-in for the host's kernel, link and file wrappers (LMHypKernelWrp11.CLMKernel, CLMBranch,
// KernFileIO) and plug-in base (KernelManageObject.CLMManageObject): the members the menu page
// object (013) calls. A link is written to and read from a file handle: a page file's record
// stream (KernFileIO's hfile) or an open file of the system (a FileStream's Handle).
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text;
using LitJson;
using Microsoft.Win32.SafeHandles;

namespace LMHypKernelWrp11
{
    public partial class CLMKernel
    {
        /// <summary>
        /// True while the kernel keeps or restores an object for undo (PushUndoModifyObject and the
        /// step it records), when an object saves its whole state instead of its page-file form.
        /// </summary>
        public bool UndoFlag() =>
            new StackTrace().GetFrames().Select(f => f.GetMethod()).Any(m => m != null
                && (m.DeclaringType == typeof(CLMKernel) || m.DeclaringType?.DeclaringType == typeof(CLMKernel))
                && m.Name.Contains(nameof(PushUndoModifyObject)));

        /// <summary>The version of the page's format as VersionStringToDouble gives it; the stand-in writes pages of its own version.</summary>
        public string PageVersion { get; set; } = "11.0.0.0";

        public double GetCurPageVersion() => VersionStringToDouble(PageVersion);

        /// <summary>"a.b.c.d" packed one byte a part (a highest), so versions compare in order.</summary>
        public double VersionStringToDouble(string version)
        {
            uint packed = 0;
            string[] parts = (version ?? "").Trim().Split('.');
            for (int i = 0; i < 4; i++)
                packed = (packed << 8) | (i < parts.Length && uint.TryParse(parts[i], out uint v) ? v & 0xFF : 0);
            return packed;
        }
    }

    public partial class CLMBranch
    {
        /// <summary>
        /// The script that follows the link in the exported page ("" for none): the link's page
        /// (a .pag gives its .html) opened in its browser window; written with double quotes so
        /// that it fits in a single-quoted attribute.
        /// </summary>
        public string ExportToDHTML()
        {
            if (!IsBranchingSomewhere()) return "";
            string target = string.IsNullOrEmpty(BrowserWindowName) ? "_self" : BrowserWindowName;
            return "window.open(\"" + GetLinkToForjQuery().Replace('\\', '/').Replace("\"", "%22").Replace("'", "%27") + "\", \"" + target + "\");";
        }

        /// <summary>Writes the link as one record to a file handle (see KernFileHandles).</summary>
        public void SaveEx(int handle)
        {
            var values = new Dictionary<string, string>();
            foreach (var p in typeof(CLMBranch).GetProperties().Where(p => p.CanWrite))
                values[p.Name] = Convert.ToString(p.GetValue(this), CultureInfo.InvariantCulture);
            KernFileIO.KernFileHandles.WriteRecord(handle, JsonMapper.ToJson(values));
        }

        /// <summary>Reads the next link record from a file handle, in the order SaveEx wrote them; the stand-in keeps no per-object sections, so the object's name is not needed.</summary>
        public void LoadEx(int handle, string objectName)
        {
            string record = KernFileIO.KernFileHandles.ReadRecord(handle);
            if (string.IsNullOrEmpty(record)) throw new EndOfStreamException("no link record left");
            JsonData values = JsonMapper.ToObject(record);
            foreach (var p in typeof(CLMBranch).GetProperties().Where(p => p.CanWrite && values.ContainsKey(p.Name)))
                p.SetValue(this, Convert.ChangeType((string)values[p.Name], p.PropertyType, CultureInfo.InvariantCulture));
        }
    }
}

namespace KernFileIO
{
    /// <summary>
    /// File handles for the links' SaveEx/LoadEx: a KernFileIO gets a negative handle (hfile) and
    /// its records are written through it; any other handle is an open file of the system, written
    /// and read one record a line, unbuffered so the file's position stays with its owner.
    /// </summary>
    public static class KernFileHandles
    {
        private static readonly ConditionalWeakTable<KernFileIO, object> s_ids = new ConditionalWeakTable<KernFileIO, object>();
        private static readonly Dictionary<int, WeakReference<KernFileIO>> s_files = new Dictionary<int, WeakReference<KernFileIO>>();
        private static int s_last;

        /// <summary>The handle of a page file's record stream.</summary>
        public static int hfile(this KernFileIO fio)
        {
            lock (s_files)
            {
                int id = (int)s_ids.GetValue(fio, f => --s_last);
                s_files[id] = new WeakReference<KernFileIO>(fio);
                return id;
            }
        }

        private static KernFileIO Find(int handle)
        {
            lock (s_files)
                return handle < 0 && s_files.TryGetValue(handle, out var w) && w.TryGetTarget(out var fio) ? fio : null;
        }

        private static FileStream SystemFile(int handle, FileAccess access) =>
            new FileStream(new SafeFileHandle((IntPtr)handle, false), access, 1);

        public static void WriteRecord(int handle, string record)
        {
            var fio = Find(handle);
            if (fio != null) { fio.WriteString(record); return; }
            var text = new StringBuilder();
            var line = KernFileIO.ToRecords(text);
            line.WriteString(record);
            line.Close();
            byte[] bytes = Encoding.UTF8.GetBytes(text.ToString());
            using (var fs = SystemFile(handle, FileAccess.Write)) fs.Write(bytes, 0, bytes.Length);
        }

        /// <summary>The next record, or null at the end.</summary>
        public static string ReadRecord(int handle)
        {
            string s = null;
            var fio = Find(handle);
            if (fio != null) return fio.LoadStringW(ref s) ? s : null;
            var bytes = new List<byte>();
            using (var fs = SystemFile(handle, FileAccess.Read))
                for (int b = fs.ReadByte(); b >= 0 && b != '\n'; b = fs.ReadByte()) bytes.Add((byte)b);
            if (bytes.Count == 0) return null;
            return KernFileIO.FromRecords(Encoding.UTF8.GetString(bytes.ToArray())).LoadStringW(ref s) ? s : null;
        }
    }
}

namespace KernelManageObject
{
    /// <summary>The host's enumerations for plug-ins: what WantLink answers.</summary>
    public static class Enums
    {
        public enum LINK_STATUS { NO_LINK = 0 }
    }

    public abstract partial class CLMManageObject
    {
        private const int MaxRecord = 4095;

        /// <summary>Writes a string as one record, or a longer one in pieces between "#begin#" and "#end#".</summary>
        protected void WriteString(KernFileIO.KernFileIO fio, string value)
        {
            value = value ?? "";
            if (value.Length <= MaxRecord) { fio.WriteString(value); return; }
            fio.WriteString("#begin#");
            for (int i = 0; i < value.Length; i += MaxRecord)
                fio.WriteString(value.Substring(i, Math.Min(MaxRecord, value.Length - i)));
            fio.WriteString("#end#");
        }

        /// <summary>Reads a string that WriteString wrote.</summary>
        protected string ReadString(KernFileIO.KernFileIO fio)
        {
            string s = null;
            fio.LoadStringW(ref s);
            if (s != "#begin#") return s;
            var result = new StringBuilder();
            while (fio.LoadStringW(ref s) && s != "#end#") result.Append(s);
            return result.ToString();
        }
    }
}
