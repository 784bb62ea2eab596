/*
 * Appends a timestamped entry with the message and exception text to a log file. The file sits
 * under the roaming application-data folder, in a subfolder named after the running executable,
 * and each inner exception's message follows in turn.
 */
using System;
using System.IO;
using System.Diagnostics;
using System.Globalization;

namespace BelreRio
{
    public static class Logger
    {
        public static void LogError(Exception ex, string message)
        {
            // Any failure while logging is swallowed, so a call never throws back into the
            // caller's error handling.
            try
            {
                var fileinfo = new FileInfo(Process.GetCurrentProcess().MainModule.FileName);
                string path = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + @"\LMSOFT\" + fileinfo.Name + @"\";

                if (!Directory.Exists(path))
                {
                    Directory.CreateDirectory(path);
                }

                File.AppendAllText(path += @"WC8ERR.LOG", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss",
                    CultureInfo.InvariantCulture) + " --- " + message + Environment.NewLine + ex.Message + Environment.NewLine);
                // After the += above, path holds the full log file name, so inner messages land in
                // the same file.
                while (ex.InnerException != null)
                {
                    ex = ex.InnerException;
                    File.AppendAllText(path, "inner:" + ex.Message + Environment.NewLine);
                }
            }
            catch
            {
            }

        }
    }
}
