// Imports the sample project folder, lists its pages and menus, re-themes it, sets a property
// bag, and uses the library's file tools, logger and links. Output goes to a temporary folder.
using System;
using System.Collections.Generic;
using System.IO;
using BelreRio;

static class Program
{
    static void Main()
    {
        // The trailing separator lets later lines append folder names straight onto this string.
        string sample = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample") + Path.DirectorySeparatorChar;
        Projet projet = Projet.ImportProject(sample + "project");
        // Menus starts empty so that the extraction below collects the menu instances found on the
        // pages.
        projet.Menus = new List<Menu>();
        foreach (Objet page in projet.GetPages())
            Console.WriteLine($"page {page.GetPageName()} '{page.GetPageTitle()}' -> {page.GetPageHtmlName()}, {page.GetObjetImage().Count} image(s)");
        // GetPage accepts a name with or without .html and falls back to the default page for a
        // name it does not find.
        Console.WriteLine("GetPage(\"contact.html\"): " + projet.GetPage("contact.html").Name + "; GetPage(\"missing\"): " + projet.GetPage("missing").Name);

        // Extraction moves each menu's style and html into an instance in projet.Menus and strips
        // them from the page object.
        foreach (Objet page in projet.GetPages())
            Menu.ExtractMenusInstanceFromPage(page, projet.Menus);
        foreach (Menu menu in projet.GetMenus())
            Console.WriteLine($"menu instance '{menu.InstanceName}' from {menu.Name}: {menu.PropertyBag.Count} properties, html {menu.Html}");
        // Lists the property names left on the contact page's second child after extraction.
        Console.WriteLine("menu on the contact page keeps: " + string.Join(", ", projet.GetPage("contact").Children[1].PropertyBag.ConvertAll(p => p.Name)));

        // Images are read from themes\blue and handed out to the unmasked images of the pages.
        projet.ChangeTheme("blue", sample + "themes" + Path.DirectorySeparatorChar);
        foreach (Objet img in projet.GetObjetImages())
            Console.WriteLine($"themed {img.Name}: {img.GetImagePath()} / {img.InnerPag}");
        projet.BgImageToSolutionRoot(sample);
        // A background given as a web address would come through here unchanged.
        Console.WriteLine("index background: " + projet.GetPage("index").PropertyBag.FindValue("bgImgSrc"));

        var bag = new PropertyBag();
        bag.SetValue("bgColor1", "#ffeecc");
        bag.SetValue("title", "ignored");
        // SetPropertyBag copies the bag to every page except title and fileName, so the title set
        // here has no effect.
        projet.SetPropertyBag(bag);
        Objet index = projet.GetPage("index");
        Console.WriteLine($"index bgColor1 {index.PropertyBag.FindValue("bgColor1")}, title still '{index.GetPageTitle()}'");

        string work = Path.Combine(Path.GetTempPath(), "belrerio-example") + Path.DirectorySeparatorChar;
        var tools = new LibTools();
        // copyDir replaces the destination folder, so a rerun starts from a fresh copy.
        tools.copyDir(sample + "themes", work + "themes");
        Console.WriteLine("copied theme files: " + Directory.GetFiles(work + "themes", "*", SearchOption.AllDirectories).Length);
        string png = "data:image/png;base64,iVBORw0KGgoAAAANSUhEUgAAAAEAAAABCAYAAAAfFcSJAAAADUlEQVR42mP8z8DwHwAFBQIAX8jx0gAAAABJRU5ErkJggg==";
        // Base64ToImg writes the data URI's bytes into work under an extension taken from the MIME
        // type, and returns the file name, here dot.png.
        Console.WriteLine("Base64ToImg: " + tools.Base64ToImg(png, work, "dot") + " (" + new FileInfo(work + "dot.png").Length + " bytes)");
        // EmptyFolder removes everything inside work but keeps the folder itself.
        tools.EmptyFolder(work);
        Console.WriteLine("after EmptyFolder: " + Directory.GetFileSystemEntries(work).Length + " entries");

        // The exception is given with an inner one, so the log receives both levels.
        Logger.LogError(new Exception("outer", new Exception("inner")), "example error");
        Console.WriteLine("logged under " + Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "LMSOFT"));
        Console.WriteLine("cookie help: " + links.CookieHelp);
    }
}
