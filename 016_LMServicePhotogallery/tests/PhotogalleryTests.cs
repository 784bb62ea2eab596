using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using KernelManageObject;
using LanneTec;
using LMHypKernelWrp11;
using LMServicePhotogallery.Model;
using LMWebCreatorCommon.Context;
using Newtonsoft.Json;
using Xunit;

namespace LMServicePhotogallery.Tests
{
    /// <summary>The photo gallery's page-object jobs, through the host example's joining of the part and the web-service stand-in.</summary>
    public class PhotogalleryTests : IDisposable
    {
        private const string Dll = "LMServicePhotogallery.DLL";
        /// <summary>
        /// Opaque grey (200,200,200) kept as an ARGB int. The tests compare ToArgb values because
        /// Color equality also compares named-colour state, not just channels.
        /// </summary>
        private static readonly int Placeholder = Color.FromArgb(255, 200, 200, 200).ToArgb();
        /// <summary>
        /// Ends with a separator because the kernel paths below are built by plain concatenation,
        /// such as m_dir + "index.pag".
        /// </summary>
        private readonly string m_dir = Path.Combine(Path.GetTempPath(), "lmphotogallery-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
        private readonly CLMKernel m_kernel;
        private readonly WebServices.StandIn m_server;

        public PhotogalleryTests()
        {
            Directory.CreateDirectory(m_dir);
            CoreCtx.IsMobile = false;
            // No sign-in dialog: a test signs in through the sign-in form's own handler.
            CoreCtx.IsHeadLess = true;
            // WebPath also ends with a separator; the export test appends "images/..." to it
            // directly.
            m_kernel = new CLMKernel { ScnPath = m_dir, PageFilename = m_dir + "index.pag", WebPath = m_dir + "web" + Path.DirectorySeparatorChar };
            AppCtx.Kernel = m_kernel;
            AppCtx.BidonKernel = new CLMKernel();
            CLMKernel.ObjectFactory = Host.PageObjects.Create;
            // Dropping the DLL's entry here and in Dispose makes ShowTab build this test's own tab
            // instead of finding one left in the table.
            CLMManageObject.m_tabelems.Remove(Dll);
            m_server = new WebServices.StandIn(WebServices.StandIn.FreePort());
            Environment.SetEnvironmentVariable("WEBSERVICES_STANDIN", m_server.Address);
        }

        public void Dispose()
        {
            // The server stops only once no preview is downloading from it.
            foreach (var o in m_kernel.Objects.ToList())
            {
                // The cast assumes every object on the kernel is a gallery. Waiting runs inside
                // OnUiThread so the preview worker's completion can still be pumped.
                OnUiThread(() => WaitForPreview((OBJServicePhotogallery)o.ManageObject));
                o.ManageObject.Destroy();
            }
            var kernel = m_kernel;
            // The manager's constructor takes the kernel by ref, and a readonly field can't be
            // passed by ref outside a constructor, so a local copy is used.
            new WebServicesManager(ref kernel).RemoveAccessToken();
            m_server.Dispose();
            CLMManageObject.m_tabelems.Remove(Dll);
            CoreCtx.IsMobile = false;
            CoreCtx.IsHeadLess = false;
            // Deleted last, once the objects are destroyed and the server is stopped.
            Directory.Delete(m_dir, true);
        }

        /// <summary>
        /// Runs a test's steps with the background workers reporting back on this thread, as in
        /// the host (the runner's own context is put back before it goes on).
        /// </summary>
        private static void OnUiThread(Action steps)
        {
            var runner = SynchronizationContext.Current;
            // Set before steps runs, so any BackgroundWorker started inside captures this context
            // and posts its completion to this thread's message queue.
            SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
            try { steps(); }
            finally { SynchronizationContext.SetSynchronizationContext(runner); }
        }

        private OBJServicePhotogallery Insert() => (OBJServicePhotogallery)Host.Program.Insert(m_kernel, Dll).ManageObject;

        /// <summary>
        /// Looks up a property of that name on the runtime type first, then a field, public or not.
        /// </summary>
        private static T Member<T>(object owner, string name)
        {
            const BindingFlags flags = BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance;
            var p = owner.GetType().GetProperty(name, flags);
            return (T)(p != null ? p.GetValue(owner) : owner.GetType().GetField(name, flags).GetValue(owner));
        }

        private static void PumpUntil(Func<bool> done)
        {
            // Gives the condition 20 seconds. Application.DoEvents runs the completions posted by
            // the workers in between.
            var deadline = DateTime.Now.AddSeconds(20);
            while (!done() && DateTime.Now < deadline)
            {
                Application.DoEvents();
                Thread.Sleep(10);
            }
            // Checks again after the loop, so a condition that becomes true right at the deadline
            // still passes.
            Assert.True(done(), "timed out");
        }

        /// <summary>Signs in with LanneTec's sign-in form, as the user types and clicks.</summary>
        private static void SignIn(OBJServicePhotogallery gallery, string password = "demo")
        {
            WebServicesManager manager = gallery.WebService;
            using (var form = new WebServiceLoginForm(ref manager))
            {
                Member<TextBox>(form, "EmailTextBox").Text = "demo@example.com";
                Member<TextBox>(form, "PasswordTextBox").Text = password;
                // Calls the protected OnClick so the form's Click handler runs as a real click
                // would. PerformClick does nothing on a control that can't be selected, as on a
                // form that is never shown.
                typeof(Button).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(Member<Button>(form, "LoginButton"), new object[] { EventArgs.Empty });
            }
        }

        /// <summary>The object's tab once its list of galleries has come back (or failed).</summary>
        private TabServicePhotogallery ShowTab(OBJServicePhotogallery gallery)
        {
            var page = new TabPage();
            gallery.ShowTabElement(page);
            // ShowTabElement puts the tab in as the page's first control.
            var tab = (TabServicePhotogallery)page.Controls[0];
            WaitForList(tab);
            return tab;
        }

        /// <summary>Waits until the tab's request for the list of galleries has come back (or failed).</summary>
        private static void WaitForList(TabServicePhotogallery tab)
        {
            PumpUntil(() => !Member<System.ComponentModel.BackgroundWorker>(tab, "bgWorkerGetInstances").IsBusy);
            // One more pass of the message loop handles anything the completion posted in turn.
            Application.DoEvents();
        }

        /// <summary>
        /// A preview counts as finished only when the worker is idle and the loading flag is
        /// cleared too.
        /// </summary>
        private static void WaitForPreview(OBJServicePhotogallery gallery) =>
            PumpUntil(() => !Member<System.ComponentModel.BackgroundWorker>(gallery, "bgWorkerGetSnappyShot").IsBusy && !Member<bool>(gallery, "m_isLoadinSnappyShot"));

        /// <summary>
        /// Searches nested controls too and takes the first control with that name.
        /// </summary>
        private static T Find<T>(Control tab, string name) where T : Control => (T)tab.Controls.Find(name, true)[0];

        /// <summary>A gallery chosen in the tab: Holidays, with its album Mountains unless album is null.</summary>
        private OBJServicePhotogallery InsertChosen(string album = "Mountains")
        {
            var gallery = Insert();
            SignIn(gallery);
            var tab = ShowTab(gallery);
            // Index 1 is Holidays, because the list starts with an empty entry.
            Find<ComboBox>(tab, "cbxPhotogalleries").SelectedIndex = 1;
            // A preview asked for while one is downloading is dropped: each choice waits for its own.
            WaitForPreview(gallery);
            if (album != null)
                Find<ComboBox>(tab, "cbxAlbums").SelectedIndex = Find<ComboBox>(tab, "cbxAlbums").FindStringExact(album);
            WaitForPreview(gallery);
            return gallery;
        }

        private static Bitmap Drawn(OBJServicePhotogallery gallery)
        {
            var bmp = new Bitmap(gallery.m_objectwrp.w, gallery.m_objectwrp.h);
            using (var g = Graphics.FromImage(bmp))
                gallery.Draw(g, 0, 0, bmp.Width, bmp.Height);
            return bmp;
        }

        [Fact]
        public void InsertGivesTheDefaultSizeAndDrawsThePlaceholder()
        {
            OnUiThread(() =>
            {
                var gallery = Insert();
                WaitForPreview(gallery);
                // An inserted gallery is 250 by 250. Drawn without a choice, it shows the grey
                // placeholder near the corner and white at the centre.
                Assert.Equal(250, gallery.m_objectwrp.w);
                Assert.Equal(250, gallery.m_objectwrp.h);
                Assert.Equal("Photogallery", gallery.GetPresetName());
                using (var bmp = Drawn(gallery))
                {
                    Assert.Equal(Placeholder, bmp.GetPixel(20, 20).ToArgb());
                    Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(125, 125).ToArgb());
                }
            });
        }

        [Fact]
        public void OnMobileTheGalleryFloatsFullWidthWithItsMargins()
        {
            OnUiThread(() =>
            {
                // Set before Insert so the new object takes the mobile layout; Dispose sets it
                // back to false.
                CoreCtx.IsMobile = true;
                var gallery = Insert();
                Assert.Equal(1, gallery.m_objectwrp.floating);
                Assert.Equal(1, gallery.m_objectwrp.IsFullWidth);
                Assert.Equal(3, gallery.m_objectwrp.margin_top);
                Assert.Equal(3, gallery.m_objectwrp.margin_bottom);
                var tab = ShowTab(gallery);
                Assert.True(Find<Panel>(tab, "PanelName").Visible);
            });
        }

        [Fact]
        public void ChoosingAGalleryAndAlbumInTheTabDrawsItsPreviewAndUndoTakesThemBack()
        {
            OnUiThread(() =>
            {
                var gallery = Insert();
                SignIn(gallery);
                var tab = ShowTab(gallery);
                var galleries = Find<ComboBox>(tab, "cbxPhotogalleries");
                var albums = Find<ComboBox>(tab, "cbxAlbums");
                // The empty first entry leaves room for "no gallery".
                Assert.Equal(new[] { "", "Holidays", "Portraits" }, galleries.Items.Cast<object>().Select(galleries.GetItemText));

                galleries.SelectedIndex = 1;
                WaitForPreview(gallery);
                Assert.Equal(1, gallery.CurrentPhotogallery.id);
                Assert.Equal(new[] { "Beach", "Mountains", "City" }, albums.Items.Cast<object>().Select(albums.GetItemText));
                Assert.Equal("Beach", albums.Text);
                albums.SelectedIndex = 1;
                // Index 1 is Mountains, whose id is 12; the tab updates the model as soon as the
                // index changes.
                Assert.Equal(12, gallery.CurrentPhotogallery.SelectedAlbum.id);
                WaitForPreview(gallery);
                // The preview request carries the object's 250-pixel size as width and height.
                Assert.Contains(m_server.Requests, r => r.StartsWith("GET /photogallery/en/image/1/album/12?width=250px&height=250px"));
                using (var bmp = Drawn(gallery))
                {
                    var tile = bmp.GetPixel(40, 200);
                    Assert.True(tile.B > tile.R + 40, "the gallery's blue tiles are drawn");
                }

                // Each choice is its own undo step: the first Undo drops the album, and the second
                // drops the gallery.
                Assert.True(m_kernel.Undo());
                Assert.Equal(1, gallery.CurrentPhotogallery.id);
                Assert.Null(gallery.CurrentPhotogallery.SelectedAlbum);
                Assert.True(m_kernel.Undo());
                Assert.Null(gallery.CurrentPhotogallery);
            });
        }

        [Fact]
        public void TheAlbumsButtonCanBeHiddenOnlyWithSeveralAlbums()
        {
            OnUiThread(() =>
            {
                var gallery = Insert();
                SignIn(gallery);
                var tab = ShowTab(gallery);
                var check = Find<CheckBox>(tab, "AlbumButtonVisibleCheckBox");
                Find<ComboBox>(tab, "cbxPhotogalleries").SelectedIndex = 2;
                WaitForPreview(gallery);
                // Portraits leaves the check box disabled, while Holidays, with three albums,
                // enables it.
                Assert.False(check.Enabled);
                Find<ComboBox>(tab, "cbxPhotogalleries").SelectedIndex = 1;
                WaitForPreview(gallery);
                Assert.True(check.Enabled);
                Assert.True(check.Checked);
                check.Checked = false;
                Assert.False(gallery.CurrentPhotogallery.AlbumsButtonVisible);
                WaitForPreview(gallery);
                // Unchecking hides the albums button in the preview request through
                // albumsButtonVisible=0.
                Assert.Contains(m_server.Requests, r => r.StartsWith("GET /photogallery/en/image/1?") && r.EndsWith("albumsButtonVisible=0"));

                // A tab made anew for a gallery whose list is cached takes the user's choice.
                CLMManageObject.m_tabelems.Remove(Dll);
                Find<ComboBox>(ShowTab(gallery), "cbxPhotogalleries").SelectedIndex = 2;
                WaitForPreview(gallery);
                Assert.Equal(2, gallery.CurrentPhotogallery.id);
            });
        }

        [Fact]
        public void SignedOutTheListStaysEmptyAndTheStateSaysSo()
        {
            OnUiThread(() =>
            {
                var gallery = Insert();
                // A wrong password leaves the manager signed out.
                SignIn(gallery, "wrong");
                Assert.False(gallery.WebService.IsConnected());
                var tab = ShowTab(gallery);
                Assert.Equal(0, Find<ComboBox>(tab, "cbxPhotogalleries").Items.Count);
                Assert.Null(gallery.m_photogalleriesItemsFromRespone);
                // The list is still requested without a token; the empty answer leaves the combo
                // box empty.
                Assert.Contains(m_server.Requests, r => r == "GET /api/photogallery/list?pageLang=en");
                // The state control refreshes on Application.Idle or through BeginInvoke, so the
                // label is awaited by pumping, not read at once.
                PumpUntil(() => tab.Controls.Find("webServicesConnectionState", true)[0].Controls.OfType<Label>().Single().Text.StartsWith("Not signed in"));
            });
        }

        [Fact]
        public void ManageOpensTheChosenEditPageWithTheTokenOrTheServicesDefault()
        {
            OnUiThread(() =>
            {
                var gallery = Insert();
                SignIn(gallery);
                // With no gallery chosen, the edit URL is the service's general edit page,
                // carrying the token and locale.
                Assert.Equal(m_server.Address + "/photogallery/edit?access_token=" + gallery.WebService.getAccessToken() + "&locale=en", gallery.getInstancesEditURL());
                var tab = ShowTab(gallery);
                Find<ComboBox>(tab, "cbxPhotogalleries").SelectedIndex = 1;
                Find<ComboBox>(tab, "cbxAlbums").SelectedIndex = 2;
                Assert.Equal(m_server.Address + "/photogallery/en/edit/1/album/13?access_token=" + gallery.WebService.getAccessToken() + "&locale=en", gallery.getInstancesEditURL());

                // The manager closes signed out: the reload fails, and the lists still take the user's choice.
                WaitForPreview(gallery);
                gallery.WebService.RemoveAccessToken();
                // The manager form's closing handler reloads the list. It is invoked directly with
                // null arguments, as no form was opened.
                tab.GetType().GetMethod("FormWebServicesBrowser_FormClosed", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(tab, new object[] { null, null });
                WaitForList(tab);
                Find<ComboBox>(tab, "cbxPhotogalleries").SelectedIndex = 2;
                WaitForPreview(gallery);
                Assert.Equal(2, gallery.CurrentPhotogallery.id);
            });
        }

        [Fact]
        public void SaveAndOpenGiveTheSameGalleryBack()
        {
            OnUiThread(() =>
            {
                var chosen = InsertChosen();
                chosen.CurrentPhotogallery.AlbumsButtonVisible = false;
                var empty = Insert();
                m_kernel.SavePage(m_kernel.PageFilename);
                var records = File.ReadAllLines(m_kernel.PageFilename);
                // An object with no gallery is saved as a "null" line.
                Assert.Contains("null", records);
                Assert.Contains(records, l => l.StartsWith("{\"id\":1,") && l.Contains("\"preview\":\"" + m_server.Address + "/photogallery/en/preview/1/album/12\""));

                var other = new CLMKernel { ScnPath = m_dir, WebPath = m_kernel.WebPath };
                // LoadPage returns the names of objects that failed to load, so an empty result
                // means every record was read.
                Assert.Empty(other.LoadPage(m_kernel.PageFilename));
                var loaded = (OBJServicePhotogallery)other.Objects[0].ManageObject;
                Assert.Equal("Holidays", loaded.CurrentPhotogallery.name);
                Assert.Equal(12, loaded.CurrentPhotogallery.SelectedAlbum.id);
                Assert.False(loaded.CurrentPhotogallery.AlbumsButtonVisible);
                Assert.Equal(3, loaded.CurrentPhotogallery.albums.Count);
                Assert.Null(((OBJServicePhotogallery)other.Objects[1].ManageObject).CurrentPhotogallery);
                WaitForPreview(loaded);
                Assert.NotNull(loaded.m_snappyShot);
                // This second kernel's objects are destroyed here, since Dispose handles only
                // m_kernel's.
                foreach (var o in other.Objects)
                {
                    WaitForPreview((OBJServicePhotogallery)o.ManageObject);
                    o.ManageObject.Destroy();
                }
            });
        }

        [Fact]
        public void ABrokenRecordFailsTheLoad()
        {
            OnUiThread(() =>
            {
                var gallery = Insert();
                m_kernel.SavePage(m_kernel.PageFilename);
                // Turns the empty gallery's "null" record into cut-off JSON.
                File.WriteAllText(m_kernel.PageFilename, File.ReadAllText(m_kernel.PageFilename).Replace("\nnull\n", "\n{\"id\":\n"));
                Assert.Equal(new[] { gallery.ObjectName }, new CLMKernel().LoadPage(m_kernel.PageFilename));
            });
        }

        [Fact]
        public void SaveRefreshesTheRoutesWhenThePageLanguageChanged()
        {
            OnUiThread(() =>
            {
                var gallery = InsertChosen(null);
                // Makes a French copy of the stored gallery by rewriting its routes and pageLang
                // as text.
                string french = JsonConvert.SerializeObject(gallery.CurrentPhotogallery).Replace("/en/", "/fr/").Replace("\"pageLang\":\"en\"", "\"pageLang\":\"fr\"");

                // Signed out, the service refuses the list: the save keeps the stored routes.
                gallery.CurrentPhotogallery = JsonConvert.DeserializeObject<Photogallery>(french);
                gallery.WebService.RemoveAccessToken();
                m_kernel.SavePage(m_kernel.PageFilename);
                // Signed out, the save can't fetch the list, so the French routes stay.
                Assert.Equal("fr", gallery.CurrentPhotogallery.route.pageLang);

                SignIn(gallery);
                m_kernel.SavePage(m_kernel.PageFilename);
                // Signed in, the save brings the routes back to the page's language, en.
                Assert.Equal("en", gallery.CurrentPhotogallery.route.pageLang);
                Assert.Equal(m_server.Address + "/photogallery/en/preview/1", (string)gallery.CurrentPhotogallery.route.preview);
                Assert.Contains(File.ReadAllLines(m_kernel.PageFilename), l => l.Contains("/photogallery/en/image/1\"") && !l.Contains("/fr/"));
            });
        }

        [Fact]
        public void ExportFramesTheGalleryPreviewOrWritesThePlaceholderImage()
        {
            OnUiThread(() =>
            {
                var chosen = InsertChosen();
                chosen.CurrentPhotogallery.AlbumsButtonVisible = false;
                var empty = Insert();
                // ExportPage returns the path of the HTML file it wrote.
                string html = File.ReadAllText(m_kernel.ExportPage());
                Assert.Contains("<div id='" + chosen.ObjectName + "'><iframe src='" + m_server.Address + "/photogallery/en/preview/1/album/12?albumsButtonVisible=0' class='photogallery-container'", html);
                Assert.Contains("#" + chosen.ObjectName + " .photogallery-container{height: 100%;", html);
                // The image is named after the page file (index) and the object, under the web
                // folder.
                string image = "images/index_" + empty.ObjectName + ".png";
                Assert.Contains("<div id='" + empty.ObjectName + "'><img src='" + image + "'/></div>", html);
                using (var png = new Bitmap(m_kernel.WebPath + image))
                {
                    Assert.Equal(new Size(250, 250), png.Size);
                    Assert.Equal(Placeholder, png.GetPixel(20, 20).ToArgb());
                }
                // The exported script registers the chosen gallery's div.
                Assert.Contains("LMObjects[objindex++] = LMDiv('" + chosen.ObjectName + "');", html);
            });
        }

        [Fact]
        public void PasteGivesAnEqualGalleryOfItsOwn()
        {
            OnUiThread(() =>
            {
                var chosen = InsertChosen();
                var copy = Insert();
                copy.CopyFrom(chosen);
                Assert.Equal(JsonConvert.SerializeObject(chosen.CurrentPhotogallery), JsonConvert.SerializeObject(copy.CurrentPhotogallery));
                // The copy's gallery is a separate object, so clearing its album leaves the
                // original's album at id 12.
                Assert.NotSame(chosen.CurrentPhotogallery, copy.CurrentPhotogallery);
                copy.CurrentPhotogallery.SelectedAlbum = null;
                Assert.Equal(12, chosen.CurrentPhotogallery.SelectedAlbum.id);
            });
        }

        [Fact]
        public void ThePropertyBagSetsTheGalleryAndAlbumIds()
        {
            OnUiThread(() =>
            {
                var gallery = InsertChosen();
                // Values may be strings or numbers. X moves the object, and the two ids choose
                // gallery 2 with album 21.
                gallery.ApplyPropertyBag("{\"X\":\"40\",\"PhotoGalleryId\":\"2\",\"PhotoGalleryAlbumId\":21}");
                Assert.Equal(40, gallery.m_objectwrp.x);
                Assert.Equal(2, gallery.CurrentPhotogallery.id);
                Assert.Equal(21, gallery.CurrentPhotogallery.SelectedAlbum.id);
                // Without an album id the whole gallery is shown.
                gallery.ApplyPropertyBag("{\"PhotoGalleryId\":\"1\"}");
                Assert.Equal(1, gallery.CurrentPhotogallery.id);
                Assert.Null(gallery.CurrentPhotogallery.SelectedAlbum);
            });
        }
    }
}
