/*
 * Unit tests for the common library's helpers: the nested busy counter, version packing, typed tag
 * reading, the process log form and project path conversion. Each test builds its own objects. The
 * form tests reach controls by their designer names through Controls.Find, so renaming a control
 * on the form breaks these tests.
 */
using System;
using System.Collections.Concurrent;
using System.Linq;
using System.Windows.Forms;
using LMWebCreatorCommon;
using LMWebCreatorCommon.Extensions;
using LMWebCreatorCommon.Forms;
using Xunit;

namespace LMWebCreatorCommon.Tests
{
    public class ProcessingHelperTests
    {
        [Fact]
        public void BusyUntilEveryNestedTokenIsDisposedOnce()
        {
            var helper = new ProcessingHelper();
            // Start hands out a token, and the helper stays busy while any token from a nested
            // Start is still undisposed.
            var outer = helper.Start();
            var inner = helper.Start();
            inner.Dispose();
            // A second Dispose of the same token must not count again, or the inner token would
            // also release the outer one's hold.
            inner.Dispose();
            Assert.True(helper.IsProcessing);
            outer.Dispose();
            Assert.False(helper.IsProcessing);
        }
    }

    public class VersionUtilitiesTests
    {
        [Fact]
        public void VersionPacksEightBitsAComponent()
        {
            Assert.Equal(0x01020304u, VersionUtilities.FormatVersionStringAsDWORD(" 1.2.3.4 "));
            Assert.Equal(0x08000C00u, VersionUtilities.FormatVersionStringAsDWORD("8.0.12"));
            // 256 does not fit in its byte and leaves nothing in the top byte, so only the 1
            // shows, as 0x00010000. A null string gives 0.
            Assert.Equal(0x00010000u, VersionUtilities.FormatVersionStringAsDWORD("256.1"));
            Assert.Equal(0u, VersionUtilities.FormatVersionStringAsDWORD(null));
            // The double is the same packed number, since 0x01020304 is 16909060.
            Assert.Equal(16909060d, VersionUtilities.VersionStringToDouble("1.2.3.4"));
        }
    }

    public class ObjectExtensionsTests
    {
        [Fact]
        public void TagOfTheAskedTypeOrNullAndNoTagPropertyThrows()
        {
            // Tag comes back only when it is of the asked type, so an int asked for as string
            // gives null. An object with no Tag property throws.
            Assert.Equal("x", new Button { Tag = "x" }.GetTag<string>());
            Assert.Null(new Button { Tag = 3 }.GetTag<string>());
            Assert.Throws<NotImplementedException>(() => "text".GetTag<string>());
        }
    }

    public class FormProcessLogTests
    {
        private static ConcurrentDictionary<string, FormProcessLog.ErrorInfo> Logs()
        {
            var logs = new ConcurrentDictionary<string, FormProcessLog.ErrorInfo>();
            // A key holds the action and, after " | ", the file. Each ErrorInfo carries three
            // texts.
            logs["Convert | home.pag"] = new FormProcessLog.ErrorInfo("missing image", "err", "out");
            logs["Upload"] = new FormProcessLog.ErrorInfo("timeout", "", "");
            return logs;
        }

        [Fact]
        public void OkSendsTheSortedReportOnlyWhenTheBoxIsChecked()
        {
            string sent = null;
            var form = new FormProcessLog(Logs(), r => sent = r);
            var list = (ListView)form.Controls.Find("ListView1", true)[0];
            var first = list.Items.Cast<ListViewItem>().Single(i => i.Text == "Convert");
            // The key is split at " | ": the action goes in the first column, the file in the
            // second and the first text in the third.
            Assert.Equal("home.pag", first.SubItems[1].Text);
            Assert.Equal("missing image", first.SubItems[2].Text);
            // A key with no separator lands in the file column and leaves the first column empty.
            Assert.Equal("", list.Items.Cast<ListViewItem>().Single(i => i.SubItems[1].Text == "Upload").Text);

            // PerformClick raises Click only on a button that can be selected, so the form must be
            // shown first.
            form.Show();
            ((Button)form.Controls.Find("ButOK", true)[0]).PerformClick();
            string nl = Environment.NewLine;
            // Entries come in key order. Each is its key and then its non-empty texts, one per
            // line, followed by a blank line; Upload's two empty texts are left out.
            Assert.Equal("Convert | home.pag" + nl + "missing image" + nl + "err" + nl + "out" + nl + nl + "Upload" + nl + "timeout" + nl + nl, sent);

            sent = null;
            form = new FormProcessLog(Logs(), r => sent = r);
            ((CheckBox)form.Controls.Find("cboxReportBug", true)[0]).Checked = false;
            form.Show();
            ((Button)form.Controls.Find("ButOK", true)[0]).PerformClick();
            // With the report box unchecked, OK sends nothing.
            Assert.Null(sent);
        }

        [Fact]
        public void TheListEndsAboveTheDetailsAndTheButtons()
        {
            var form = new FormProcessLog(Logs(), r => { });
            form.Show();
            var list = form.Controls.Find("ListView1", true)[0];
            // The details box is the only TextBox directly on the form. The list must end above
            // it, and it above the button panel.
            var details = form.Controls.OfType<TextBox>().Single();
            Assert.True(list.Bottom <= details.Top, list.Bounds + " overlaps " + details.Bounds);
            Assert.True(details.Bottom <= form.Controls.Find("Panel1", true)[0].Top);
        }
    }

    public class PathUtilitiesTests
    {
        [Fact]
        public void PathsTurnRelativeAndBackAndLocationsAreTold()
        {
            // The base folder is matched without regard to case, so a lower-case path still
            // becomes relative.
            Assert.Equal(@".\images\a.png", PathUtilities.FileToRelatifPath(@"C:\Site\", @"c:\site\images\a.png"));
            // A path on another drive is returned as it is.
            Assert.Equal(@"D:\other\a.png", PathUtilities.FileToRelatifPath(@"C:\Site\", @"D:\other\a.png"));
            Assert.Equal(@"C:\Site\images\a.png", PathUtilities.FileToAbsolutePath(@"C:\Site\", @".\images\a.png"));
            // The literal NULL and a web address are left unchanged by FileToAbsolutePath.
            Assert.Equal("NULL", PathUtilities.FileToAbsolutePath(@"C:\Site\", "NULL"));
            Assert.Equal("https://x.example/a.png", PathUtilities.FileToAbsolutePath(@"C:\Site\", "https://x.example/a.png"));
            Assert.Equal("Ete_2024.pag", PathUtilities.ValidateNameForFTP("", "Été 2024.pag"));
            // Empty gives 0, a drive letter or leading slash 1, a bare relative path 2, a URL 3
            // and a UNC share 4.
            Assert.Equal(new[] { 0, 1, 1, 2, 3, 4 }, new[] { "", @"C:\a.png", "/tmp/a.png", @"images\a.png", "http://x/a.png", @"\\srv\a.png" }.Select(PathUtilities.GetFileLocation));
        }
    }
}
