// Stand-in for the host's kernel and object wrappers (LMHypKernelWrp11.CLMKernel, CLMObject) and
// the plug-in base (KernelManageObject.CLMManageObject): the members the button page object
// (004) calls. Project files keep paths relative to the project folder (".\IMAGES\a.png");
// exported files go to the web folder's images folder.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text.RegularExpressions;

namespace LMHypKernelWrp11
{
    public partial class CLMObject
    {
        public int IsDockInParentAllowed { get; set; } = 1;
        public int HasAutoHeight { get; set; } = 1;
    }

    public partial class CLMKernel
    {
        private static string Local(string path) => path.Replace('\\', Path.DirectorySeparatorChar);

        /// <summary>".\IMAGES\a.png" gives the file in the project folder; a rooted path, a URL or "" is returned unchanged.</summary>
        public string FileToAbsolutePath(string path)
        {
            if (string.IsNullOrEmpty(path) || path.Contains("://") || path.StartsWith("\\\\") || Path.IsPathRooted(Local(path))) return path;
            return ScnPath + Local(path.StartsWith(".\\") || path.StartsWith("./") ? path.Substring(2) : path);
        }

        /// <summary>A file in the project folder gives ".\sub\file"; any other path is returned unchanged.</summary>
        public string FileToRelatifPath(string path)
        {
            if (string.IsNullOrEmpty(path) || ScnPath == "" || !path.StartsWith(ScnPath, StringComparison.OrdinalIgnoreCase)) return path;
            return ".\\" + path.Substring(ScnPath.Length).Replace(Path.DirectorySeparatorChar, '\\');
        }

        /// <summary>Whether a file the page refers to exists; a missing one is reported on the error output.</summary>
        public bool CheckFile(string path, int a, int b, string page, string objectName, string message)
        {
            if (File.Exists(Local(path))) return true;
            Console.Error.WriteLine(page + ": " + objectName + ": " + message + ": " + path);
            return false;
        }

        /// <summary>Copies a file from outside the project into its folder (e.g. IMAGES) and points the path at the copy.</summary>
        public void ImportFileToProject(ref string path, string folder)
        {
            if (string.IsNullOrEmpty(path) || !File.Exists(Local(path)) || path.StartsWith(ScnPath, StringComparison.OrdinalIgnoreCase)) return;
            string dest = ScnPath + folder + Path.DirectorySeparatorChar + Path.GetFileName(Local(path));
            Directory.CreateDirectory(Path.GetDirectoryName(dest));
            FCopyCheckDate(path, dest);
            path = dest;
        }

        /// <summary>
        /// The name a file takes in the exported site: the web folder's images folder. 0: the
        /// file does not exist; 1: it is already there; 2: it has to be copied there.
        /// </summary>
        public int GetExportName(string path, out string exportName)
        {
            exportName = WebPath + "images" + Path.DirectorySeparatorChar + Path.GetFileName(Local(path));
            if (!File.Exists(Local(path))) return 0;
            return string.Equals(Path.GetFullPath(Local(path)), Path.GetFullPath(exportName), StringComparison.OrdinalIgnoreCase) ? 1 : 2;
        }

        /// <summary>Copies a file unless the destination is already as new as the source.</summary>
        public void FCopyCheckDate(string source, string dest)
        {
            source = Local(source);
            dest = Local(dest);
            if (!File.Exists(dest) || File.GetLastWriteTimeUtc(dest) < File.GetLastWriteTimeUtc(source))
                File.Copy(source, dest, true);
        }
    }
}

namespace KernelManageObject
{
    public abstract partial class CLMManageObject
    {
        /// <summary>
        /// Sets declarations in the first rule of a CSS string ("#id {left:10px;}"): each style
        /// replaces the declaration of its name or is added; a style whose value is null removes
        /// it. The second set, where given, is applied after the first.
        /// </summary>
        protected string updateStrCSSObj(string strCSSObj, Dictionary<string, string> styles, Dictionary<string, string> moreStyles)
        {
            int open = strCSSObj.IndexOf('{'), close = strCSSObj.IndexOf('}', open + 1);
            if (open < 0 || close < 0) return strCSSObj;
            string body = strCSSObj.Substring(open + 1, close - open - 1);
            foreach (var set in new[] { styles, moreStyles })
            {
                if (set == null) continue;
                foreach (var style in set)
                {
                    body = Regex.Replace(body, @"(^|;)\s*" + Regex.Escape(style.Key) + @"\s*:[^;]*(;|$)", "$1");
                    if (style.Value != null) body = body.TrimEnd() + (body.Trim() == "" || body.TrimEnd().EndsWith(";") ? "" : ";") + style.Key + ":" + style.Value + ";";
                }
            }
            return strCSSObj.Substring(0, open + 1) + body + strCSSObj.Substring(close);
        }
    }
}
