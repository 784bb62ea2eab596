using LMHypKernelWrp11;

namespace LMWebCreatorCommon.Context
{
    /// <summary>
    /// What the running program is: set by the host at start. The licence stays in force:
    /// LicenseIsValid is false and the serial number and activation key are empty until the
    /// host's licence check sets them.
    /// </summary>
    public static class CoreCtx
    {
        public static bool IsMobile { get; set; }
        public static bool IsHeadLess { get; set; }
        public static string ExecutablePath { get; set; } = "";
        public static string ProductVersion { get; set; } = "";
        public static bool LicenseIsValid { get; set; }
        public static string SerialNumber { get; set; } = "";
        public static string ActivationKey { get; set; } = "";
    }

    /// <summary>The application's kernels and document, set by the host at start.</summary>
    public static class AppCtx
    {
        /// <summary>The kernel of the page being edited.</summary>
        public static CLMKernel Kernel { get; set; }

        /// <summary>A kernel with no page, asked only for settings such as the edit font.</summary>
        public static CLMKernel BidonKernel { get; set; }

        public static DocumentContext Doc { get; } = new DocumentContext();

        public static KernelContext KernCtx { get; } = new KernelContext();
    }

    /// <summary>The open project.</summary>
    public class DocumentContext
    {
        public string ScnPath => AppCtx.Kernel?.ScnPath ?? "";

        /// <summary>Writes the kernel's page to its page file.</summary>
        public static void SavePage(CLMKernel kernel)
        {
            kernel.SavePage(kernel.PageFilename);
        }
    }

    /// <summary>The kernels the application creates besides the main one.</summary>
    public class KernelContext
    {
        /// <summary>Drops a kernel that GetTempKernel opened: its objects are destroyed.</summary>
        public void DestroyTempKernel(CLMKernel kernel)
        {
            foreach (var obj in kernel.Objects)
                obj.ManageObject?.Destroy();
            kernel.Objects.Clear();
        }
    }
}
