// The page background dialog (007): the host opens it on its page; what the page holds after it
// is written on the output and, with the editor open, shown.
using System.Windows.Forms;
using LMHypKernelWrp11;

namespace Host
{
    public static partial class Screens
    {
        internal static string DescribeBackground(LMHypPageWRP11.CLMPage page)
        {
            page.GetMaskSource(out string source);
            page.GetNMasks(out int n);
            string text = "colour " + page.BGColor + ", image '" + page.BackgroundFile + "', mask source '" + source + "'";
            for (int i = 0; i < n; i++)
            {
                page.GetMask(i, out string file, out string colour);
                text += "\n mask " + colour + ": " + file;
            }
            return text;
        }

        /// <summary>Edit Undo takes the change back.</summary>
        private static readonly Entry s_pageBackground = Register("Page background...", "page-background", (kernel, owner) =>
        {
            using (var form = new LMWebCreatorPageRes11.FormPageBackground(kernel.PageObject))
                Report(owner, form.ShowDialog(owner) == DialogResult.OK ? "Page background" : "Page background (cancelled)", DescribeBackground(kernel.PageObject));
        });
    }
}
