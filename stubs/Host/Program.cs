// The start: sets the program's context up, creates a kernel stand-in with one page and opens
// the editor window. Arguments let an unattended run do the same work:
//   --mobile            mobile mode (CoreCtx.IsMobile)
//   --project DIR       the project folder (default: a "project" folder beside the page)
//   --open FILE.pag     open a page file
//   --insert DLLNAME    insert a page object (repeatable)
//   --show SCREEN       open one of the host-level screens (Screens.All: its Argument)
//   --save FILE.pag     save the page
//   --export DIR        export the page as html into DIR
//   --exit              run the steps above without a window and exit
using System;
using System.IO;
using System.Windows.Forms;
using LMHypKernelWrp11;
using LMWebCreatorCommon.Context;

// The host's one version: its assembly's, which the screens send (the template creator's "vers"), and CoreCtx.ProductVersion.
[assembly: System.Reflection.AssemblyVersion("1.0.0.0")]

namespace Host
{
    public static class Program
    {
        [STAThread]
        public static int Main(string[] args)
        {
            string Arg(string name)
            {
                int i = Array.IndexOf(args, name);
                return i >= 0 && i + 1 < args.Length ? args[i + 1] : null;
            }
            bool Has(string name) => Array.IndexOf(args, name) >= 0;

            CoreCtx.IsMobile = Has("--mobile");
            CoreCtx.IsHeadLess = Has("--exit");
            CoreCtx.ExecutablePath = AppDomain.CurrentDomain.BaseDirectory;
            CoreCtx.ProductVersion = typeof(Program).Assembly.GetName().Version.ToString();
            CLMKernel.ObjectFactory = PageObjects.Create;

            string project = Arg("--project") ?? Path.Combine(Path.GetTempPath(), "host-project");
            Directory.CreateDirectory(project);
            var kernel = new CLMKernel
            {
                ScnPath = Path.GetFullPath(project) + Path.DirectorySeparatorChar,
                PageFilename = Path.Combine(Path.GetFullPath(project), "index.pag"),
                Mobile = CoreCtx.IsMobile,
            };
            kernel.SetupjQTempDir();
            AppCtx.Kernel = kernel;
            AppCtx.BidonKernel = new CLMKernel();

            try
            {
                if (Arg("--open") != null)
                {
                    foreach (string name in kernel.LoadPage(Path.GetFullPath(Arg("--open"))))
                        Console.Error.WriteLine("not loaded: " + name);
                }
                for (int i = 0; i < args.Length - 1; i++)
                {
                    if (args[i] != "--insert") continue;
                    var obj = Insert(kernel, args[i + 1]);
                    Console.WriteLine("inserted " + obj.objectname + " " + obj.w + "x" + obj.h);
                }
                foreach (var screen in Screens.All)
                    if (Arg("--show") == screen.Argument)
                        screen.Open(kernel, null);
                if (Arg("--save") != null)
                {
                    kernel.SavePage(Path.GetFullPath(Arg("--save")));
                    Console.WriteLine("saved " + kernel.PageFilename + " with " + kernel.Objects.Count + " objects");
                }
                if (Arg("--export") != null)
                {
                    kernel.WebPath = Path.GetFullPath(Arg("--export")) + Path.DirectorySeparatorChar;
                    Console.WriteLine("exported " + kernel.ExportPage());
                }
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine(ex);
                return 1;
            }
            if (Has("--exit"))
                return 0;

            Application.EnableVisualStyles();
            var editor = new EditorForm(kernel);
            Application.Run(editor);
            return 0;
        }

        /// <summary>Creates the page object of a dllname and places it on the page.</summary>
        public static CLMObject Insert(CLMKernel kernel, string dllname)
        {
            var manage = PageObjects.Create(dllname) ?? throw new ArgumentException("no page object " + dllname);
            return kernel.AddObject(dllname, manage);
        }
    }
}
