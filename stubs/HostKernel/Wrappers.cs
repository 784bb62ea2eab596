// Stand-ins for the host's other COM wrappers: the link (branch) of an object, its tooltip,
// the sound preview, the page object, the application utilities, the script parser and the
// kernel manager. Only the members that the parts call.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace LMHypKernelWrp11
{
    /// <summary>
    /// A link: where it leads (a page, a URL, an anchor, a file, a gadget), with the options of the
    /// browser window it opens in and its jQuery Mobile transition.
    /// </summary>
    public partial class CLMBranch
    {
        private CLMKernel m_kernel;
        private bool m_forceRoot;

        public string LinkTo { get; set; } = "";
        public string Parameter { get; set; } = "";
        public string Title { get; set; } = "";
        public string BranchName { get; set; } = "";
        public string BrowserWindowName { get; set; } = "";
        public string jQEffect { get; set; } = "";
        public string UserString { get; set; } = "";
        public float delay { get; set; }
        public int GadgetID { get; set; }
        public int BrowserW { get; set; } = 640;
        public int BrowserH { get; set; } = 480;
        public bool BrowserOpenInNewWindow { get; set; }
        public bool BrowserMenuBar { get; set; }
        public bool BrowserToolBar { get; set; }
        public bool BrowserStatus { get; set; }
        public bool BrowserScrollBar { get; set; } = true;
        public bool BrowserResizeEnable { get; set; } = true;
        public bool BrowserSetDefaultWH { get; set; }
        public bool CmdShow { get; set; }
        public bool IsCloseApp { get; set; }
        public bool IsProgDependant { get; set; }
        public bool IsShowStamp { get; set; }

        public void SetKernel(object kernel) => m_kernel = kernel as CLMKernel;
        public void GetKernel(out object kernel) => kernel = m_kernel;
        public void SetForceRoot(bool forceRoot) => m_forceRoot = forceRoot;

        /// <summary>The link relative to the project folder, as the page's html writes it.</summary>
        public string RelatifLinkTo
        {
            get
            {
                string scn = m_kernel?.ScnPath ?? "";
                return scn != "" && LinkTo.StartsWith(scn, StringComparison.OrdinalIgnoreCase)
                    ? LinkTo.Substring(scn.Length).Replace('\\', '/')
                    : LinkTo;
            }
        }

        public bool IsBranchingSomewhere() => !string.IsNullOrEmpty(LinkTo) || !string.IsNullOrEmpty(Parameter);

        /// <summary>The href of the link in a jQuery Mobile page: a page file becomes its .html.</summary>
        public string GetLinkToForjQuery()
        {
            string link = RelatifLinkTo;
            if (link.EndsWith(".pag", StringComparison.OrdinalIgnoreCase))
                link = link.Substring(0, link.Length - 4) + ".html";
            return link + Parameter;
        }

        public void CopyTo(CLMBranch other)
        {
            foreach (var p in typeof(CLMBranch).GetProperties())
                if (p.CanWrite) p.SetValue(other, p.GetValue(this));
            other.m_kernel = m_kernel;
            other.m_forceRoot = m_forceRoot;
        }
    }

    /// <summary>The link's coclass name.</summary>
    public class CLMBranchClass : CLMBranch
    {
    }

    public partial class CLMToolTip
    {
        public string Message { get; set; } = "";
    }

    /// <summary>Plays a sound file for its preview; the stand-in host has no sound device, it only keeps which file plays.</summary>
    public partial class CLMPreviewSound
    {
        public string Playing { get; private set; }
        public void LMPlaySound(string filename) => Playing = filename;
        public void LMStopSound() => Playing = null;
    }
}

namespace LMHypPageWRP11
{
    /// <summary>The page as an object of its own: its title and web file extension.</summary>
    public partial class CLMPage : LMHypKernelWrp11.CLMObject
    {
        public CLMPage(LMHypKernelWrp11.CLMKernel kernel) : base(kernel, "LMPAGE.DLL", "Page") { }

        public string Title { get; set; } = "";
        public string WebExtension { get; private set; } = ".html";
        public void SetWebExtension(string extension) => WebExtension = extension;
    }
}

namespace LMHypAppWRP11
{
    public interface ILMAppUtil
    {
        void Init(string executablePath);
        bool ValidQuicktimeAndOS();
    }

    public partial class CLMAppUtil : ILMAppUtil
    {
        public string ExecutablePath { get; private set; }
        public void Init(string executablePath) => ExecutablePath = executablePath;
        /// <summary>The old media-player check: nothing here needs it.</summary>
        public bool ValidQuicktimeAndOS() => true;
    }
}

namespace LMScriptParserPrj11
{
    /// <summary>
    /// Reads and rewrites the handlers of the page script: each handler is
    /// "function NAME()\n{\n...\n}", one statement a line. An event's actions are
    /// "object.Action();" statements; a roll-over handler shows (visible -1) or hides (0) objects
    /// with "LMRollOver('object', visible);".
    /// </summary>
    public partial class CLMScriptParser10
    {
        private static Match FindFunction(string script, string name) =>
            Regex.Match(script ?? "", @"function\s+" + Regex.Escape(name) + @"\s*\(\)\s*\{(?<body>[^}]*)\}\r?\n?");

        private static string[] Statements(string script, string name, string pattern)
        {
            var m = FindFunction(script, name);
            if (!m.Success) return null;
            var found = Regex.Matches(m.Groups["body"].Value, pattern).Cast<Match>().Select(x => x.Groups[1].Value).ToArray();
            return found.Length == 0 ? null : found;
        }

        private static string Rewrite(string script, string name, IEnumerable<string> statements)
        {
            script = script ?? "";
            var m = FindFunction(script, name);
            if (m.Success) script = script.Remove(m.Index, m.Length);
            var lines = statements?.ToList() ?? new List<string>();
            if (lines.Count == 0) return script;
            if (script.Length > 0 && !script.EndsWith("\n")) script += "\n";
            return script + "function " + name + "()\n{\n" + string.Concat(lines.Select(l => "  " + l + "\n")) + "}\n";
        }

        public void GetRollOverObjectsInFunction(string script, string name, out string[] objects) =>
            objects = Statements(script, name, @"LMRollOver\('([^']*)'");

        public void SetRollOverObjectsInFunction(string script, string name, string[] objects, int visible, out string newScript) =>
            newScript = Rewrite(script, name, objects?.Select(o => "LMRollOver('" + o + "', " + visible + ");"));

        /// <summary>The event's actions as "object.Action();".</summary>
        public void GetEventActionInFunction(string script, string name, out string[] actions) =>
            actions = Statements(script, name, @"(?m)^\s*(\w+\.\w+\(.*\);)\s*$");

        public void SetEventActionInFunction(string script, string name, string[] actions, out string newScript) =>
            newScript = Rewrite(script, name, actions);
    }
}

namespace KernManage
{
    public partial class CKernelManage
    {
        public object GetManageObjectFromName(LMHypKernelWrp11.CLMKernel kernel, string name)
        {
            kernel.GetObjectFromName(name, out object obj);
            return (obj as LMHypKernelWrp11.CLMObject)?.ManageObject;
        }
    }

    /// <summary>A numeric entry box: the number typed, as CNumValue.</summary>
    public partial class CNumData : System.Windows.Forms.NumericUpDown
    {
        public CNumData() { Maximum = 100000; }

        public int CNumValue
        {
            get => (int)Value;
            set => Value = value;
        }
    }
}
