// Runs the library's public calls: busy scopes, version strings, tags and the process log.
// With --close the log window presses its own OK button once shown.
using System;
using System.Collections.Concurrent;
using System.Linq;
using System.Windows.Forms;
using LMWebCreatorCommon;
using LMWebCreatorCommon.Extensions;
using LMWebCreatorCommon.Forms;

static class Program
{
    /// <summary>
    /// Windows Forms needs a single-threaded apartment for Application.Run and the form.
    /// </summary>
    [STAThread]
    static void Main(string[] args)
    {
        var helper = new ProcessingHelper();
        using (helper.Start())
        {
            // This inner scope is disposed by hand, so IsProcessing can be printed while only the
            // outer scope remains.
            var inner = helper.Start();
            Console.WriteLine("busy inside two scopes: " + helper.IsProcessing);
            inner.Dispose();
            Console.WriteLine("busy after the inner scope: " + helper.IsProcessing);
        }
        Console.WriteLine("busy after both scopes: " + helper.IsProcessing);

        // "garbage" shows what both conversions return for text that is not a version.
        foreach (var v in new[] { "1.2.3.4", "8.0.12", "garbage" })
            Console.WriteLine($"version {v}: DWORD 0x{VersionUtilities.FormatVersionStringAsDWORD(v):X8}, double {VersionUtilities.VersionStringToDouble(v)}");

        var button = new Button { Tag = "tagged button" };
        Console.WriteLine("tag: " + button.GetTag<string>());

        var logs = new ConcurrentDictionary<string, FormProcessLog.ErrorInfo>();
        logs["Convert | home.pag"] = new FormProcessLog.ErrorInfo("Image missing", "images/a.png not found", "convert home");
        logs["Build | site"] = new FormProcessLog.ErrorInfo("Build stopped", "1 error", "build site");
        logs["Upload"] = new FormProcessLog.ErrorInfo("Timeout", "", "upload 3 files");
        // The callback receives the report text once it is sent and prints it.
        var form = new FormProcessLog(logs, report => Console.WriteLine("report sent:\n" + report));
        if (args.Contains("--close"))
            form.Shown += (s, e) => ((Button)form.Controls.Find("ButOK", true)[0]).PerformClick();
        // Blocks until the log form closes.
        Application.Run(form);
    }
}
