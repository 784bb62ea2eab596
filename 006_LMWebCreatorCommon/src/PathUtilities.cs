using System;
using System.Globalization;
using System.Text;

namespace LMWebCreatorCommon
{
    /// <summary>
    /// Paths as the project files keep them: relative to a base folder as ".\sub\file", absolute
    /// when used.
    /// </summary>
    public static class PathUtilities
    {
        /// <summary>".\images\a.png" under base "C:\Site\" gives "C:\Site\images\a.png"; an empty,
        /// "NULL", rooted or web path is returned unchanged.</summary>
        public static string FileToAbsolutePath(string basePath, string file)
        {
            if (string.IsNullOrEmpty(file) || file == "NULL" || GetFileLocation(file) != 2)
                return file;
            string rel = file.StartsWith(".\\") || file.StartsWith("./") ? file.Substring(2) : file;
            return basePath + rel;
        }

        /// <summary>"C:\Site\images\a.png" under base "C:\Site\" gives ".\images\a.png"; a file
        /// outside the base folder is returned unchanged.</summary>
        public static string FileToRelatifPath(string basePath, string file)
        {
            if (string.IsNullOrEmpty(file) || string.IsNullOrEmpty(basePath))
                return file;
            if (file.StartsWith(basePath, StringComparison.OrdinalIgnoreCase))
                return ".\\" + file.Substring(basePath.Length);
            return file;
        }

        /// <summary>
        /// Makes a file name that any FTP server takes: accents dropped, and every character other
        /// than a letter, digit, '-', '_' or '.' replaced by '_'. "Été 2024" gives "Ete_2024".
        /// </summary>
        public static string ValidateNameForFTP(string path, string name)
        {
            var sb = new StringBuilder();
            foreach (char c in (name ?? "").Normalize(NormalizationForm.FormD))
            {
                if (CharUnicodeInfo.GetUnicodeCategory(c) == UnicodeCategory.NonSpacingMark)
                    continue;
                sb.Append((c < 128 && char.IsLetterOrDigit(c)) || c == '-' || c == '_' || c == '.' ? c : '_');
            }
            return path + sb.ToString();
        }

        /// <summary>
        /// Where a file lies: 0 nowhere (empty), 1 on a local drive, 2 relative to the project,
        /// 3 on the web (a URL), 4 on a network share (\\server\share).
        /// </summary>
        public static int GetFileLocation(string file)
        {
            if (string.IsNullOrEmpty(file))
                return 0;
            if (file.StartsWith("\\\\"))
                return 4;
            if ((file.Length > 1 && file[1] == ':') || file.StartsWith("/"))
                return 1;
            if (file.Contains("://"))
                return 3;
            return 2;
        }
    }
}
