/*
 * Tests for the YouTube page object: inserting, drawing, mobile layout, editing through its tab
 * with undo, saving and loading, export to HTML and script, copying and property bags. The
 * constructor points the static contexts at a fresh kernel in a temporary folder and sets the
 * kernel's object factory. Dispose resets the mobile flag, the cached tab and the folder, because
 * those statics outlive each test. Objects are made through Host.Program.Insert and reached
 * through their ManageObject, and the tab is driven as a user would, by setting control values and
 * raising Leave.
 */
using System;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using KernelManageObject;
using LMHypKernelWrp11;
using LMWebCreatorCommon.Context;
using Xunit;

namespace LMYoutube.Tests
{
    /// <summary>The YouTube video's page-object jobs, through the host example's own joining of the part.</summary>
    public class YoutubeTests : IDisposable
    {
        /// <summary>
        /// This is the dll name under which the object is inserted and its tab is cached.
        /// </summary>
        private const string Dll = "LMYoutube.DLL";
        private readonly string m_dir = Path.Combine(Path.GetTempPath(), "lmyoutube-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
        private readonly CLMKernel m_kernel;

        public YoutubeTests()
        {
            Directory.CreateDirectory(m_dir);
            CoreCtx.IsMobile = false;
            // The page file, project folder and web output folder all sit in m_dir, so saving and
            // exporting write there.
            m_kernel = new CLMKernel { ScnPath = m_dir, PageFilename = m_dir + "index.pag", WebPath = m_dir + "web" + Path.DirectorySeparatorChar };
            AppCtx.Kernel = m_kernel;
            AppCtx.BidonKernel = new CLMKernel();
            // The factory is static, so it is set again for each test along with the contexts.
            CLMKernel.ObjectFactory = Host.PageObjects.Create;
            // The tab is cached per dllname with the kernel it was made for: each test has its own kernel.
            CLMManageObject.m_tabelems.Remove(Dll);
        }

        public void Dispose()
        {
            // IsMobile is static, so a mobile test must not leave it on for the next test.
            CoreCtx.IsMobile = false;
            CLMManageObject.m_tabelems.Remove(Dll);
            Directory.Delete(m_dir, true);
        }

        /// <summary>
        /// Inserts through the host on this test's kernel and returns the YouTube object behind the
        /// new page object.
        /// </summary>
        private OBJYoutube Insert() => (OBJYoutube)Host.Program.Insert(m_kernel, Dll).ManageObject;

        /// <summary>
        /// ShowTabElement fills the page with the object's tab, which is taken here as its first
        /// control.
        /// </summary>
        private static TabYoutube ShowTab(OBJYoutube video)
        {
            var page = new TabPage();
            video.ShowTabElement(page);
            return (TabYoutube)page.Controls[0];
        }

        /// <summary>
        /// The search reaches nested controls, and a wrong name throws IndexOutOfRangeException.
        /// </summary>
        private static T Find<T>(Control tab, string name) where T : Control => (T)tab.Controls.Find(name, true)[0];

        /// <summary>The user leaves a field: its Leave event is raised.</summary>
        private static void Leave(Control c) =>
            typeof(Control).GetMethod("OnLeave", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(c, new object[] { EventArgs.Empty });

        private string Export()
        {
            // ExportPage returns the path of the written page, which is read back whole.
            return File.ReadAllText(m_kernel.ExportPage());
        }

        [Fact]
        public void InsertGivesTheDefaultSizeAndDrawsThePlaceholder()
        {
            var video = Insert();
            // A new video gets the default size of 250 by 250.
            Assert.Equal(250, video.m_objectwrp.w);
            Assert.Equal(250, video.m_objectwrp.h);
            Assert.Equal("Youtube", video.GetPresetName());
            using (var bmp = new Bitmap(250, 250))
            {
                using (var g = Graphics.FromImage(bmp))
                    video.Draw(g, 0, 0, 250, 250);
                // The placeholder's corner is gray 200 and its centre is white.
                Assert.Equal(Color.FromArgb(255, 200, 200, 200).ToArgb(), bmp.GetPixel(20, 20).ToArgb());
                Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(125, 125).ToArgb());
            }
        }

        [Fact]
        public void OnMobileTheVideoSpansThePageWithoutSideMargins()
        {
            // Init reads CoreCtx.IsMobile, so it must be set before the call.
            CoreCtx.IsMobile = true;
            var wrp = new CLMObject(m_kernel, Dll, "video") { margin_left = 5, margin_right = 5 };
            new OBJYoutube().Init(wrp);
            Assert.Equal(1, wrp.floating);
            Assert.Equal(1, wrp.IsFullWidth);
            Assert.Equal(3, wrp.margin_top);
            Assert.Equal(3, wrp.margin_bottom);
            Assert.Equal(0, wrp.margin_left);
            // The video floats at full width with 3 above and below, and the side margins of 5
            // drop to 0.
            Assert.Equal(0, wrp.margin_right);
        }

        [Fact]
        public void EditingInTheTabChangesTheVideoAndUndoTakesItBack()
        {
            var video = Insert();
            var tab = ShowTab(video);
            var src = Find<TextBox>(tab, "txtSrc");
            src.Text = "https://www.youtube.com/watch?feature=share&v=dQw4w9WgXcQ&t=42s";
            Leave(src);
            // Leave commits the text, and the address keeps only v, dropping feature and t.
            Assert.Equal("https://www.youtube.com/watch?v=dQw4w9WgXcQ", (string)video.m_content["src"]);
            var start = Find<NumericUpDown>(tab, "numStartTime");
            start.Value = 30;
            Leave(start);
            // Combo boxes commit as soon as the selection changes, with no Leave needed.
            Find<ComboBox>(tab, "cbxAutoplay").SelectedIndex = 1;
            Find<ComboBox>(tab, "cbxTheme").SelectedIndex = 1;
            Find<ComboBox>(tab, "cbxLoop").SelectedIndex = 1;
            Assert.Equal(30, (int)video.m_content["start"]);
            Assert.Equal(1, (int)video.m_content["autoplay"]);
            Assert.Equal(1, (int)video.m_content["theme"]);
            // loop is kept as the string true or false, not as a number.
            Assert.Equal("true", (string)video.m_content["loop"]);

            // One Undo takes back only the last change, the loop, and the theme set before it
            // stays.
            Assert.True(m_kernel.Undo());
            Assert.Equal("false", (string)video.m_content["loop"]);
            Assert.Equal(1, (int)video.m_content["theme"]);
        }

        [Fact]
        public void AnAddressWithoutAnIdIsKeptAsTyped()
        {
            var video = Insert();
            var src = Find<TextBox>(ShowTab(video), "txtSrc");
            src.Text = "https://youtu.be/abcdEFGhijk";
            Leave(src);
            // An address with no v parameter is stored as typed.
            Assert.Equal("https://youtu.be/abcdEFGhijk", (string)video.m_content["src"]);
            // It goes into the script unchanged.
            Assert.Contains("'https://youtu.be/abcdEFGhijk'.split('v=')[1]", Export());
        }

        [Fact]
        public void TheTabFollowsTheSelectedVideo()
        {
            var first = Insert();
            var second = Insert();
            second.m_content["start"] = 12;
            ShowTab(first);
            var tab = ShowTab(second);
            // The tab shows the second video's start, not that of the one shown before it.
            Assert.Equal(12, Find<NumericUpDown>(tab, "numStartTime").Value);
            Find<ComboBox>(tab, "cbxTheme").SelectedIndex = 1;
            Assert.Equal(1, (int)second.m_content["theme"]);
            // The change reaches only the second video, and the first keeps theme 0.
            Assert.Equal(0, (int)first.m_content["theme"]);
        }

        [Fact]
        public void SavedPageOpensToTheSameVideosAndADamagedRecordIsRefused()
        {
            var video = Insert();
            video.m_content["src"] = "https://www.youtube.com/watch?v=M7lc1UVf-VE";
            video.m_content["start"] = 10;
            video.m_content["loop"] = "true";
            Insert();
            m_kernel.SavePage(m_kernel.PageFilename);

            var other = new CLMKernel { ScnPath = m_dir };
            // LoadPage returns the names of the objects it refused, so an empty result means all
            // loaded.
            Assert.Empty(other.LoadPage(m_kernel.PageFilename));
            Assert.Equal(2, other.Objects.Count);
            var copy = (OBJYoutube)other.Objects[0].ManageObject;
            // The loaded content matches the saved content field for field.
            Assert.Equal(video.m_content.ToJson(), copy.m_content.ToJson());

            string text = File.ReadAllText(m_kernel.PageFilename);
            // Cutting the src value leaves the record with a key and no value.
            File.WriteAllText(m_kernel.PageFilename, text.Replace("{\"src\":\"https://www.youtube.com/watch?v=M7lc1UVf-VE\"", "{\"src\":"));
            // Only the damaged object is refused, named LMYoutube1, and the other still loads.
            Assert.Equal(new[] { "LMYoutube1" }, other.LoadPage(m_kernel.PageFilename));
            Assert.Single(other.Objects);
        }

        [Fact]
        public void ExportWritesThePlayerDivAndTheScriptThatCreatesIt()
        {
            var video = Insert();
            video.m_content["src"] = "https://www.youtube.com/watch?v=M7lc1UVf-VE";
            video.m_content["autoplay"] = 1;
            video.m_content["loop"] = "true";
            video.m_content["start"] = 10;
            video.m_content["end"] = 20;
            video.m_content["theme"] = 1;
            string html = Export();
            Assert.Contains(".youtube-player{ width:100%; height:100%; }", html);
            // The outer div takes the object's name, and the inner one that name plus
            // _youtube_iframe.
            Assert.Contains("<div id='LMYoutube1'><div id='LMYoutube1_youtube_iframe' class='youtube-player'></div></div>", html);
            Assert.Contains("var video_id_LMYoutube1 = 'https://www.youtube.com/watch?v=M7lc1UVf-VE'.split('v=')[1];", html);
            // Further parameters after the id are cut at their "&".
            Assert.Contains("var video_id_LMYoutube1 = 'https://www.youtube.com/watch?v=M7lc1UVf-VE'.split('v=')[1];if (video_id_LMYoutube1) video_id_LMYoutube1 = video_id_LMYoutube1.split('&')[0];", html);
            // autoplay 1 becomes true, and loop true becomes 1 with the id as its playlist. theme
            // 1 becomes 'light', and rel:0 follows.
            Assert.Contains("new YT.Player('LMYoutube1_youtube_iframe', {videoId: video_id_LMYoutube1, playerVars: {autoplay: true, loop: 1, playlist:video_id_LMYoutube1, start: 10, end: 20, theme: 'light', rel:0}});", html);
        }

        [Fact]
        public void ExportKeepsTheAddressInsideItsScriptString()
        {
            var video = Insert();
            video.m_content["src"] = "https://x/?v=a'</script>";
            video.m_content["start"] = "soon";
            string html = Export();
            Assert.Contains("'https://x/?v=a\\u0027\\u003c/script\\u003e'.split('v=')[1]", html);
            // A start that is not a number exports as 0, and autoplay and loop keep their defaults
            // of false and 0.
            Assert.Contains("autoplay: false, loop: 0, start: 0,", html);
        }

        [Fact]
        public void CopyGivesAnEqualVideoOfItsOwn()
        {
            var video = Insert();
            video.m_content["src"] = "https://www.youtube.com/watch?v=M7lc1UVf-VE";
            video.m_content["end"] = 60;
            var copy = Insert();
            copy.CopyFrom(video);
            Assert.Equal(video.m_content.ToJson(), copy.m_content.ToJson());
            video.m_content["end"] = 5;
            // The copy's end stays 60 after the original changes, so CopyFrom gives it content of
            // its own.
            Assert.Equal(60, (int)copy.m_content["end"]);
        }

        [Fact]
        public void PropertyBagSetsTheVideoAndTheTabStillOpens()
        {
            var video = Insert();
            // Property bag values arrive as strings: vidSrc sets src, startTime and endTime set
            // the times, autoplay is read as a number and X sets the object's x.
            video.ApplyPropertyBag("{\"vidSrc\":\"https://www.youtube.com/watch?v=M7lc1UVf-VE\",\"startTime\":\"12\",\"endTime\":\"40\",\"autoplay\":\"1\",\"X\":\"50\"}");
            Assert.Equal("https://www.youtube.com/watch?v=M7lc1UVf-VE", (string)video.m_content["src"]);
            Assert.Equal(50, video.m_objectwrp.x);
            var tab = ShowTab(video);
            // The tab opens with the numbers converted from those strings.
            Assert.Equal(12, Find<NumericUpDown>(tab, "numStartTime").Value);
            Assert.Equal(40, Find<NumericUpDown>(tab, "numEndTime").Value);
            Assert.Equal(1, Find<ComboBox>(tab, "cbxAutoplay").SelectedIndex);
            // The export carries the same values, with autoplay shown as true.
            Assert.Contains("autoplay: true, loop: 0, start: 12, end: 40,", Export());
        }
    }
}
