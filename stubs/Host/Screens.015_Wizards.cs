// LanneTec's host-level screens: the new page and new project wizards, the project
// folder tree, the web-service account and browser, and the COM helpers the host creates by
// ProgId. Each prints its result on the console, as the host would act on it.
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using LanneTec;
using LMHypKernelWrp11;

namespace Host
{
    public static partial class Screens
    {
        /// <summary>The wizards take the first open form as their owner: from the command line a blank one stands for the editor.</summary>
        private static void WithOpenForm(Action show)
        {
            if (Application.OpenForms.Count > 0) { show(); return; }
            using (var holder = new Form { Text = "Host", StartPosition = FormStartPosition.CenterScreen, Size = new System.Drawing.Size(900, 700) })
            {
                holder.Show();
                show();
            }
        }

        private static readonly Entry s_newPage = Register("New page (library)...", "new-page", (kernel, owner) => WithOpenForm(() =>
        {
            string page = null, ext = null;
            if (new Util().GetNewPageFromLibrairie(owner as Control, ref page, ref ext))
                Console.WriteLine("new page " + page + " " + ext);
        }));

        private static readonly Entry s_newPageFrom = Register("New page (given pages)...", "new-page-from", (kernel, owner) =>
        {
            var pages = new Dictionary<string, string> { ["Empty page"] = @"Lib\Pages\Default\index.pag", ["Home page (one line)"] = @"Lib\Pages\Default\home.pag" };
            using (var form = new FormCreateNewPage(pages))
                if (form.ShowDialog(owner) == DialogResult.OK)
                    Console.WriteLine("new page " + form.GetPageFilename() + " " + form.PageExtension);
        });

        private static readonly Entry s_newProject = Register("New project...", "new-project", (kernel, owner) => WithOpenForm(() =>
        {
            string dir = "";
            kernel.GetOpenFileInitialDirectory("Path_Projects", ref dir);
            // The wizards cut the stored folder's last character, its trailing separator; the kernel
            // stand-in keeps a file's folder, hence the "_" folder.
            if (string.IsNullOrEmpty(dir))
                kernel.SetOpenFileInitialDirectory("Path_Projects", Path.Combine(Path.GetTempPath(), "host-projects", "_", "x"));
            string project = null, ext = null;
            bool justOpen = false, templateCreator = false;
            if (new Util().GetNewProjectFromLibrairie(owner as Control, kernel, ref project, ref ext, "en", "US", ref justOpen, ref templateCreator))
                Console.WriteLine("new project " + project + " " + ext + (templateCreator ? " (template creator)" : ""));
        }));

        private static readonly Entry s_openProject = Register("Open project (folder tree)...", "open-project", (kernel, owner) =>
        {
            using (var form = new Form { Text = "Open project", Size = new System.Drawing.Size(700, 480) })
            {
                var tree = new UCExplorerBrowser { Dock = DockStyle.Fill };
                var projects = new ListBox { Dock = DockStyle.Right, Width = 320 };
                tree.Init(LMWebCreatorCommon.Context.CoreCtx.IsMobile);
                tree.SelectionChanged += folder =>
                {
                    projects.Items.Clear();
                    foreach (string p in tree.GetProjects() ?? new string[0]) projects.Items.Add(p);
                };
                projects.DoubleClick += (s, e) =>
                {
                    if (projects.SelectedItem == null) return;
                    Console.WriteLine("open project " + projects.SelectedItem);
                    kernel.ScnPath = Path.GetDirectoryName((string)projects.SelectedItem) + Path.DirectorySeparatorChar;
                    form.Close();
                };
                form.Controls.Add(tree);
                form.Controls.Add(projects);
                form.Shown += (s, e) => tree.SetPath(Path.GetDirectoryName(kernel.ScnPath.TrimEnd(Path.DirectorySeparatorChar)));
                form.ShowDialog(owner);
            }
        });

        private static readonly Entry s_account = Register("Web services account...", "webservices-account", (kernel, owner) =>
        {
            var manager = new WebServicesManager(ref kernel);
            if (manager.IsConnected())
                using (var form = new WebServiceLoginForm(ref manager)) form.ShowDialog(owner);
            else
                manager.CheckAccessToken();
            Console.WriteLine(manager.IsConnected() ? "signed in as " + manager.getEmail() : "not signed in");
        });

        private static readonly Entry s_browser = Register("Web services browser...", "webservices-browser", (kernel, owner) =>
        {
            using (var form = new FormWebServicesBrowser(WebRequestHelper.ResolveUrl(BelreRio.SystemUrls.WEBSERVICES_URL + "/")))
            {
                form.DocumentCompleted += (s, e) => Console.WriteLine("page " + e.Document.DocumentNode.SelectSingleNode("//title")?.InnerText);
                form.ShowDialog(owner);
            }
        });

        private static readonly Entry s_branch = Register("Link (ComBranch)...", "com-branch", (kernel, owner) =>
        {
            var branch = new CLMBranch();
            branch.SetKernel(kernel);
            object param = branch;
            bool ok = new ComBranch().Execute(ref param, "en-US");
            Console.WriteLine("branch " + (ok ? "OK " + branch.LinkTo : "cancelled"));
        });

        private static readonly Entry s_color = Register("Choose colour (ComChooseColor)...", "com-color", (kernel, owner) =>
        {
            int r = 51, g = 102, b = 153;
            bool ok = new ComChooseColor().Execute(ref kernel, ref r, ref g, ref b);
            Console.WriteLine("colour " + (ok ? r + " " + g + " " + b : "cancelled"));
        });

        private static readonly Entry s_delta = Register("Publish (ComDelta)...", "com-delta", (kernel, owner) =>
        {
            var delta = new ComDelta();
            delta.SetScnPath(kernel.ScnPath);
            Console.WriteLine("publish " + delta.CheckFTP("en-US", ref kernel));
        });

        private static readonly Entry s_fileNotFound = Register("File not found (ComFileNotFound)...", "com-filenotfound", (kernel, owner) =>
        {
            string page = kernel.PageFilename == "" ? "index.pag" : kernel.PageFilename;
            Console.WriteLine("file not found " + new ComFileNotFound().Execute(Path.Combine(kernel.ScnPath, "Images", "missing.png"), page, "LMLINE1", "en-US"));
        });

        private static readonly Entry s_api = Register("Web services check (ApiClient)", "api-check", (kernel, owner) =>
        {
            var api = new ApiClient();
            Console.WriteLine("ok " + api.CheckOk().Result);
            api.SendCrashReport(new NewCrashReportRequest()).Wait();
            Console.WriteLine("crash report sent");
            var activation = api.ActivateWebCreatorRequest("en", 0, "", "", "", "", "", "", "", "", "", "", "", "", "", false, "", "").Result;
            Console.WriteLine("activation " + (activation.IsSuccess ? "accepted" : "refused " + activation.StatusCode + " " + activation.ErrorMessage));
        });
    }
}
