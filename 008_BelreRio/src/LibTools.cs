/*
 * File helpers that mirror one directory tree into another, write a data-URL image to disk, and
 * clear a folder's contents while keeping the folder itself.
 */
using System.IO;
using System.Text.RegularExpressions;
using System;
using Newtonsoft.Json.Linq;

namespace BelreRio
{
    public class LibTools
    {
        /// <summary>
        /// Deletes and recreates destDir. It then rebuilds every subfolder and copies every file by
        /// putting destDir in place of sourceDir inside each full path. A missing source folder is
        /// created first, so the result is an empty destination.
        /// </summary>
        public void copyDir(string sourceDir, string destDir)
        {
            DirectoryInfo dir = new DirectoryInfo(sourceDir);

            if (!dir.Exists)
            {
                dir.Create();
            }

            DirectoryInfo dest = new DirectoryInfo(destDir);
            if (dest.Exists) {
                dest.Delete(true);
            }
            dest.Create();

            //create the directory structure
            string[] directories = Directory.GetDirectories(sourceDir, "*", SearchOption.AllDirectories);

            foreach (string sDir in directories)
            {
                Directory.CreateDirectory(sDir.Replace(sourceDir, destDir));
            }

            string[] files = Directory.GetFiles(sourceDir, "*.*", SearchOption.AllDirectories);

            foreach (string sFile in files)
            {
                File.Copy(sFile, sFile.Replace(sourceDir, destDir), true);
            }

            return;
        }

        /// <summary>
        /// Splits the data URL into image type and base64 payload. The bytes go to path + name +
        /// "." + type only when no such file exists. Returns just the file name, so
        /// "data:image/png;base64,..." with name "logo" gives "logo.png".
        /// </summary>
        public string Base64ToImg(string data, string path, string name)
        {
            Match Matches = Regex.Match(data, "data:image/(?<type>.+?);base64,(?<data>.+)");
            GroupCollection Groups = Matches.Groups;
            byte[] imgData = Convert.FromBase64String(Groups["data"].Value);

            string filename = path + name + "." + Groups["type"]?.ToString();
            if (!File.Exists(filename)) {
                File.WriteAllBytes(filename, imgData);
            }
            return name + "." + Groups["type"]?.ToString();
        }

        public void EmptyFolder(string path) 
        {
                DirectoryInfo directory = new DirectoryInfo(path);
                foreach (FileInfo file in directory.GetFiles()) file.Delete();
                foreach (DirectoryInfo subDirectory in directory.GetDirectories()) subDirectory.Delete(true);            
        }

    }
}
