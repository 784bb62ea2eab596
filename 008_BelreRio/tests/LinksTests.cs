/*
 * Tests for the BelreRio project model and its file tools. Each test runs on project JSON written
 * to a fresh temporary folder. ImportProject turns the JSON files in that folder into pages, and
 * the tests check page lookup, menu extraction into shared instances, theme image assignment,
 * background paths and property bags on pages. The LibTools tests cover folder copying, data-URI
 * writing and folder emptying. xUnit builds a new ProjetTests for each test, so every test gets
 * its own folder, which Dispose removes.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Xunit;

namespace BelreRio.Tests
{
    public class ProjetTests : IDisposable
    {
        /// <summary>
        /// The folder is unique per instance and ends with a separator, so file names can be
        /// appended to it directly.
        /// </summary>
        private readonly string m_dir = Path.Combine(Path.GetTempPath(), "belrerio-tests-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;

        public ProjetTests() => Directory.CreateDirectory(m_dir);
        public void Dispose() => Directory.Delete(m_dir, true);

        /// <summary>
        /// The JSON is one page with fileName and title and three children. Two are images on
        /// old.jpg, the first with an empty masks list and the second with none. The third is a
        /// simple menu of instance main with W at 700 and Color1 set to menuColor.
        /// </summary>
        private static string PageJson(string name, string menuColor = "") =>
            "{\"Objets\":[{\"Type\":\"LMPAGE.DLL\",\"Name\":\"" + name + "\",\"PropertyBag\":[{\"Name\":\"fileName\",\"Value\":\"" + name + ".pag\"},{\"Name\":\"title\",\"Value\":\"T-" + name + "\"}]," +
            "\"Children\":[{\"Type\":\"LMIMG.DLL\",\"Name\":\"img\",\"InnerPag\":\"<img src='old.jpg'>\",\"PropertyBag\":[{\"Name\":\"imgFile\",\"Value\":\"old.jpg\"},{\"Name\":\"masks\",\"Value\":\"[]\"}],\"Children\":[]}," +
            "{\"Type\":\"LMIMG.DLL\",\"Name\":\"img2\",\"InnerPag\":\"<img src='old.jpg'>\",\"PropertyBag\":[{\"Name\":\"imgFile\",\"Value\":\"old.jpg\"}],\"Children\":[]}," +
            "{\"Type\":\"LMSimpleMenu.DLL\",\"Name\":\"m\",\"Html\":\"<ul/>\",\"PropertyBag\":[{\"Name\":\"MenuInstanceName\",\"Value\":\"main\"},{\"Name\":\"W\",\"Value\":\"700\"},{\"Name\":\"Color1\",\"Value\":\"" + menuColor + "\"}],\"Children\":[]}]}]}";

        [Fact]
        public void ImportedFolderGivesItsPagesAndFallsBackToTheDefaultPage()
        {
            File.WriteAllText(m_dir + "a.json", PageJson("index"));
            File.WriteAllText(m_dir + "b.json", PageJson("contact"));
            Projet p = Projet.ImportProject(m_dir);
            // Each of the two files gives one page.
            Assert.Equal(2, p.GetPages().Count);
            // A name with .html finds the same page as the bare name.
            Assert.Equal("contact", p.GetPage("contact.html").Name);
            // An unknown name falls back to the index page rather than failing.
            Assert.Equal("index", p.GetPage("nowhere").Name);
            Assert.Equal("T-contact", p.GetPage("contact").GetPageTitle());
        }

        [Fact]
        public void MenusAreExtractedOncePerInstanceAndStrippedOnThePage()
        {
            File.WriteAllText(m_dir + "a.json", PageJson("index", "red"));
            Projet p = Projet.ImportProject(m_dir);
            // An instance named main is already known, so extraction must not add another.
            p.Menus = new List<Menu> { new Menu { InstanceName = "main", Type = "LMSimpleMenu.DLL", Name = "existing" } };
            Objet page = p.GetPage("index");
            Menu.ExtractMenusInstanceFromPage(page, p.Menus);
            Assert.Single(p.GetMenus());
            // The list still holds the existing instance, not one built from the page.
            Assert.Equal("existing", p.GetMenus()[0].Name);
            Objet onPage = page.Children[2];
            // On the page, the menu object loses its html and its Color1 is blanked, while W
            // stays.
            Assert.Null(onPage.Html);
            Assert.Equal("", onPage.PropertyBag.FindValue("Color1"));
            Assert.Equal("700", onPage.PropertyBag.FindValue("W"));

            var fresh = new List<Menu>();
            Menu.ExtractMenusInstanceFromPage(Projet.ImportProject(m_dir).GetPage("index"), fresh);
            // Into an empty list, the instance takes Color1 from the page and leaves W empty:
            // style goes to the instance and layout stays on the page.
            Assert.Equal("red", fresh[0].PropertyBag.FindValue("Color1"));
            Assert.Equal("", fresh[0].PropertyBag.FindValue("W"));
        }

        [Fact]
        public void ThemeFilesGoToUnmaskedImagesInTurn()
        {
            File.WriteAllText(m_dir + "a.json", PageJson("index"));
            Projet p = Projet.ImportProject(m_dir);
            // A mask on the second image keeps it out of theming, so the single theme file goes to
            // the first image.
            p.GetPage("index").Children[1].PropertyBag.SetValue("masks", "[{\"mskFile\":\"m.png\"}]");
            string themes = Path.Combine(Path.GetTempPath(), "themes-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(themes + "one");
            File.WriteAllText(themes + "one/x.jpg", "x");
            // ChangeTheme reads the files in themes + one.
            p.ChangeTheme("one", themes);
            Objet page = p.GetPage("index");
            Assert.Equal(@".\images\x.jpg", page.Children[0].GetImagePath());
            // Both the image path and the src inside its html become .\images\x.jpg.
            Assert.Equal(@"<img src='.\images\x.jpg'>", page.Children[0].InnerPag);
            Assert.Equal("old.jpg", page.Children[1].GetImagePath());
            // The masked image keeps both its file and its mask.
            Assert.Equal(new[] { "m.png" }, page.Children[1].GetMask());
            Directory.Delete(themes, true);
        }

        [Fact]
        public void ThemeAndBackgroundLeaveAnImageWithoutFileAndAWebAddress()
        {
            File.WriteAllText(m_dir + "a.json", PageJson("index"));
            Projet p = Projet.ImportProject(m_dir);
            Objet page = p.GetPage("index");
            // The first image is given an empty file before theming.
            page.Children[0].PropertyBag.SetValue("imgFile", "");
            Directory.CreateDirectory(m_dir + "one");
            File.WriteAllText(m_dir + "one/x.jpg", "x");
            // Here the theme folder is the project folder itself, so the files come from m_dir +
            // one.
            p.ChangeTheme("one", m_dir);
            // Its html keeps old.jpg even though its path now takes the theme file.
            Assert.Equal("<img src='old.jpg'>", page.Children[0].InnerPag);
            Assert.Equal(@".\images\x.jpg", page.Children[0].GetImagePath());

            page.PropertyBag.SetValue("bgImgSrc", "https://cdn.example/bg.png");
            // A web address for the background is left as it is.
            p.BgImageToSolutionRoot(m_dir);
            Assert.Equal("https://cdn.example/bg.png", page.PropertyBag.FindValue("bgImgSrc"));
        }

        [Fact]
        public void PropertyBagIsSetOnEveryPageButTitleAndFileNameStay()
        {
            File.WriteAllText(m_dir + "a.json", PageJson("index"));
            Projet p = Projet.ImportProject(m_dir);
            var bag = new PropertyBag();
            bag.SetValue("title", "new");
            bag.SetValue("bgColor1", "#fff");
            // The second SetValue replaces bgColor1 with null.
            bag.SetValue("bgColor1", null);
            p.SetPropertyBag(bag);
            Objet page = p.GetPage("index");
            // The title in the bag is not applied to the page.
            Assert.Equal("T-index", page.GetPageTitle());
            // A null value arrives on the page as an empty string.
            Assert.Equal("", page.PropertyBag.FindByName("bgColor1").Value);
        }
    }

    public class LibToolsTests
    {
        [Fact]
        public void CopyDirReplacesTheDestinationAndDataUrisBecomeFiles()
        {
            string root = Path.Combine(Path.GetTempPath(), "libtools-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(root + "src/sub");
            File.WriteAllText(root + "src/sub/a.txt", "a");
            Directory.CreateDirectory(root + "dst");
            // A file already in the destination shows whether copyDir keeps or replaces it.
            File.WriteAllText(root + "dst/stale.txt", "old");
            var tools = new LibTools();
            tools.copyDir(root + "src", root + "dst");
            Assert.True(File.Exists(root + "dst/sub/a.txt"));
            // The subfolder is copied, and the stale file is gone.
            Assert.False(File.Exists(root + "dst/stale.txt"));

            // The returned name takes its extension from the MIME type.
            Assert.Equal("dot.gif", tools.Base64ToImg("data:image/gif;base64,R0lGODlhAQABAAAAACw=", root, "dot"));
            // The file holds the decoded payload, whose length the test checks.
            Assert.Equal(14, new FileInfo(root + "dot.gif").Length);

            tools.EmptyFolder(root);
            // The folder is left empty but still exists, so Directory.Delete below succeeds.
            Assert.Empty(Directory.GetFileSystemEntries(root));
            // A folder that does not exist throws rather than being created.
            Assert.Throws<DirectoryNotFoundException>(() => tools.EmptyFolder(root + "missing"));
            Directory.Delete(root);
        }

        [Fact]
        public void CookieHelpLinkIsAnAddress()
        {
            // CookieHelp must parse as an absolute address.
            Assert.True(Uri.IsWellFormedUriString(links.CookieHelp, UriKind.Absolute));
        }
    }
}
