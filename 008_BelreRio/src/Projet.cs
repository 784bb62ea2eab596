/*
 * Models a site project as Json.NET-serializable records. A Projet owns top-level Objet trees, of
 * which those typed LMPAGE.DLL are pages, plus Menu records and a Palette. Each Objet and Menu
 * carries a PropertyBag, a name/value list that the page, image and menu helpers read and write by
 * name. ExtractMenusInstanceFromPage moves menus out of pages into a menu collection and leaves a
 * positioned placeholder behind, and Objet(Menu) turns a menu back into an object tree. The Reset
 * methods zero ID fields throughout a tree.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using Newtonsoft.Json;
using System.IO;

namespace BelreRio
{
    public class Domain
    {
        public int ID { get; set; }
        public string Name { get; set; }
        public int ProjetID { get; set; }

        [JsonIgnore]
        public virtual Projet Projet { get; set; }

        [JsonIgnore]
        public int Status { get; set; }

        public Domain()
        {
        }

    }

    /// <summary>
    /// A menu tree kept outside any page; InstanceName is the key that several page placements
    /// share.
    /// </summary>
    public class Menu
    {
        public int ID { get; set; }
        public string Type { get; set; }
        public string Name { get; set; }
        public string InstanceName { get; set; }
        public string InnerPag { get; set; }
        public string Css { get; set; }
        public string Html { get; set; }
        public string Js { get; set; }
        public virtual PropertyBag PropertyBag { get; set; }
        public int ProjetID { get; set; }
        public int? MenuID { get; set; }

        public List<Menu> Children { get; set; }

        [JsonIgnore]
        public virtual Projet Projet { get; set; }

        public Menu()
        {
            PropertyBag = new PropertyBag();
            Children = new List<Menu>();
        }

        /// <summary>
        /// Copies an object tree into a menu tree. The bag is deep-copied through a JSON round
        /// trip, so later edits to the menu leave the object's bag alone. The position keys W, H,
        /// X, Y and the instance name are then dropped. For a missing key, Remove gets null and
        /// leaves a bag with no null entries unchanged. An empty instance name is stored as null.
        /// </summary>
        public Menu(Objet objet)
        {
            Children = new List<Menu>();
            string instanceName = objet.PropertyBag.FindValue("MenuInstanceName");
            if (instanceName != "")
                InstanceName = instanceName;
            else
                InstanceName = null;

            Name = objet.Name;
            Projet = objet.Projet;
            Type = objet.Type;
            InnerPag = objet.InnerPag;
            Html = objet.Html;
            Css = objet.Css;
            Js = objet.Js;
            PropertyBag = JsonConvert.DeserializeObject<PropertyBag>(
                          JsonConvert.SerializeObject(objet.PropertyBag));
            PropertyBag.Remove(PropertyBag.FindByName("W"));
            PropertyBag.Remove(PropertyBag.FindByName("H"));
            PropertyBag.Remove(PropertyBag.FindByName("X"));
            PropertyBag.Remove(PropertyBag.FindByName("Y"));
            PropertyBag.Remove(PropertyBag.FindByName("MenuInstanceName"));
            ProjetID = objet.ProjetID;
            for (int j = 0; j < objet.Children.Count; j++)
            {
                Children.Add(new Menu(objet.Children[j]));
            }
        }

        /// <summary>
        /// Walks the page tree depth-first. For each LMSimpleMenu.DLL object it keeps one Menu per
        /// instance name, the first one met, and then strips the object in place to a placeholder.
        /// Menus without an instance name produce no Menu but are still stripped, and their
        /// placeholder stores an empty name.
        /// </summary>
        public static void ExtractMenusInstanceFromPage(Objet page, ICollection<Menu> menuInstances)
        {
            MenuEqualityComparer comparer = new MenuEqualityComparer();
            Dictionary<string, Menu> pageMenuInstances = new Dictionary<string, Menu>();

            List<Objet> flattenPage = new List<Objet>();
            page.ConvertObjectAndChildrenToList(ref flattenPage);

            foreach (Objet o in flattenPage)
            {
                if (o.Type == "LMSimpleMenu.DLL")
                {
                    string instanceName = o.PropertyBag.FindValue("MenuInstanceName");
                    if (instanceName != "")
                    {
                        // The menu must be built here, before the clearing below; otherwise it
                        // would copy the emptied object.
                        if (!pageMenuInstances.ContainsKey(instanceName))
                            pageMenuInstances.Add(instanceName, new Menu(o));
                    }

                    // keep only information about position of the menu in the page and instance name
                    // to prevent page update if instance changed
                    o.Css = null;
                    o.Html = null;
                    o.Js = null;
                    o.InnerPag = null;
                    o.Children = new List<Objet>();
                    // A fresh bag replaces the old one rather than trimming it, so every other
                    // property of the menu object is lost.
                    PropertyBag pb = new PropertyBag();
                    pb.SetValue("MenuInstanceName", instanceName);
                    pb.SetValue("W", o.PropertyBag.FindValue("W"));
                    pb.SetValue("H", o.PropertyBag.FindValue("H"));
                    pb.SetValue("X", o.PropertyBag.FindValue("X"));
                    pb.SetValue("Y", o.PropertyBag.FindValue("Y"));
                    o.PropertyBag = pb;
                }
            }

            // add only menu instances not already present
            foreach (Menu pageMenu in pageMenuInstances.Values.ToList())
            {
                if (!menuInstances.Contains(pageMenu, comparer))
                    menuInstances.Add(pageMenu);
            }
        }

        /// <summary>
        /// Clears the ID and reassigns the project; unlike Objet.Reset, children are left as they
        /// are.
        /// </summary>
        public void Reset(int projetId = 0)
        {
            ID = 0;
            ProjetID = projetId;
        }
    }

    class MenuEqualityComparer : IEqualityComparer<Menu>
    {
        public bool Equals(Menu m1, Menu m2)
        {
            if (m1 == null && m2 == null)
                return true;
            else if (m1 == null || m2 == null)
                return false;
            else if (m1.InstanceName == m2.InstanceName)
                return true;
            else
                return false;
        }

        /// <summary>
        /// Sums the character codes of InstanceName and XORs the total with ProjetID. For example,
        /// name "ab" (97+98=195) with ProjetID 3 gives 195^3=192. A null InstanceName throws.
        /// </summary>
        public int GetHashCode(Menu m)
        {
            int sum = 0;
            string name = m.InstanceName;

            for (int i = 0; i < name.Length; i++)
            {
                char letter = name[i];
                sum += Convert.ToInt32(letter);
            }

            return m.ProjetID ^ sum;
        }
    }

    public class Objet
    {
        /// <summary>
        /// Type-name fragments for IsObjectSupported; an entry matches any Type that contains it,
        /// ignoring case.
        /// </summary>
        public static readonly string[] SUPPORTED_OBJETS = new string[]{
            "LMACCORDION",
            "LMTABCTL",
            "LMDiaporama",
            "LMBOX" ,
            "LMTXT" ,
            "LMLINE" ,
            "LMIMG" ,
            "LMPANEL" ,
            "LMPAYPAL" ,
            "LMYoutube" ,
            "LMOWeb" ,
            "LMLABEL" ,
            "LMSimpleButton" ,
            "LMSimpleForm" ,
            "LMServiceCloudElement",
            "LMServicePhotogallery", 
            "LMSimpleMenu",
            "LMTABCTL",
            "LMGoogleMap",
            "LMGoogleTranslate" };

        public int ID { get; set; }
        public string Type { get; set; }
        public string Name { get; set; }
        public string InnerPag { get; set; }
        public string Css { get; set; }
        public string Html { get; set; }
        public string Js { get; set; }
        public virtual PropertyBag PropertyBag { get; set; }
        public int ProjetID { get; set; }
        public int? ObjetID { get; set; }
        public int? OrderPosition { get; set; }

        [JsonIgnore]
        public virtual Projet Projet { get; set; }

        [JsonIgnore]
        public virtual Objet Parent { get; set; }

        public List<Objet> Children { get; set; }
        
        public Objet()
        {
            PropertyBag = new PropertyBag();
            Children = new List<Objet>();
        }

        /// <summary>
        /// Rebuilds an object tree from a menu, deep-copying the bag through JSON. ID, ObjetID,
        /// Parent and OrderPosition keep their defaults, and the position keys removed when the
        /// menu was made are not restored.
        /// </summary>
        public Objet(Menu menu)
        {
            Children = new List<Objet>();
            Name = menu.Name;
            Projet = menu.Projet;
            Type = menu.Type;
            InnerPag = menu.InnerPag;
            Html = menu.Html;
            Css = menu.Css;
            Js = menu.Js;
            PropertyBag = JsonConvert.DeserializeObject<PropertyBag>(
                          JsonConvert.SerializeObject(menu.PropertyBag));
            ProjetID = menu.ProjetID;
            for (int j = 0; j < menu.Children.Count; j++)
            {
                Children.Add(new Objet(menu.Children[j]));
            }
        }

        /// <summary>
        /// Recursively zeroes ID, clears ObjetID and sets ProjetID on this object and every
        /// descendant.
        /// </summary>
        public void Reset(int projetId = 0)
        {
            ID = 0;
            ObjetID = null;
            ProjetID = projetId;
            foreach (Objet o in this.Children)
            {
                o.Reset(projetId);
            }
        }

        /// <summary>
        /// Case-insensitive substring test against each entry that stops at the first hit;
        /// "LMImg.dll" contains "lmimg" and passes.
        /// </summary>
        public bool IsObjectSupported()
        {
            bool found = false;
            foreach (string s in SUPPORTED_OBJETS)
            {
                if (this.Type.ToLower().IndexOf(s.ToLower()) >= 0)
                {
                    found = true;
                    break;
                }
            }
            return found;
        }

        public string GetPageTitle()
        {
            return this.PropertyBag.FindValue("title");
        }

        /// <summary>
        /// Cuts fileName at its first dot: "index.pag" gives "index" and "a.b.pag" gives "a". A
        /// name without a dot is returned whole.
        /// </summary>
        public string GetPageName()
        {
            string pagename = this.PropertyBag.FindValue("fileName");
            if (pagename.IndexOf('.') == -1) return pagename;
            pagename = pagename.Remove(pagename.IndexOf('.'));
            return pagename;
        }

        public string GetPageHtmlName()
        {
            return GetPageName() + ".html";
        }

        /// <summary>
        /// Unlike IsObjectSupported, this test is case-sensitive, so "lmtabctl.dll" does not match.
        /// </summary>
        public bool isCanvasContainer()
        {
            var TypeTCanvasBox = new string[]
            {
                "LMACCORDION",
                "LMTABCTL",
                "LMDiaporama"
            };
            bool found = false;
            foreach (string s in TypeTCanvasBox)
            {
                if (this.Type.IndexOf(s) >= 0)
                {
                    found = true;
                    break;
                }
            }
            return found;
        }

        /// <summary>
        /// Replaces the current imgFile path inside InnerPag with newImg. The search text is the
        /// stored path with each doubled backslash collapsed to one. imgFile itself is not updated
        /// here, and nothing happens when it is empty.
        /// </summary>
        public void ReplaceInnerImg(string newImg)
        {
            string oldImg = this.GetImagePath();
            if (oldImg == "")
                return;
            this.InnerPag = this.InnerPag.Replace(oldImg.Replace("\\\\", "\\"), newImg);
        }

        /// <summary>
        /// Parses the masks property as a JSON array and returns each element's mskFile value in
        /// order.
        /// </summary>
        public List<string> GetMask()
        {
            var masks = JsonConvert.DeserializeObject<Newtonsoft.Json.Linq.JArray>(this.PropertyBag.FindValue("masks"));
            List<string> returnedString = new List<string>();
            foreach (var mask in masks)
            {
                string di = mask.Value<string>("mskFile");
                returnedString.Add(di);
            }
            return returnedString;
        }

        public string GetImagePath()
        {
            return this.PropertyBag.FindValue("imgFile");
        }

        public List<Objet> GetObjetImage()
        {
            return GetObjetImage(true);
        }

        /// <summary>
        /// Appends this object and then its descendants depth-first, each parent before its
        /// children. A null list is replaced by a new one that reaches the caller through ref.
        /// </summary>
        public void ConvertObjectAndChildrenToList(ref List<Objet> outputList)
        {
            if (outputList == null) outputList = new List<Objet>();
            outputList.Add(this);
            foreach (Objet child in this.Children)
            {
                child.ConvertObjectAndChildrenToList(ref outputList);
            }
        }

        /// <summary>
        /// Searches descendants only. A child that has children is searched recursively and never
        /// added itself, so only leaves are tested. A leaf LMIMG.DLL is always added when mask is
        /// true; when mask is false it is added only if masks is null, empty or "[]". A leaf
        /// LMBOX.DLL is added whenever it has an imgFile.
        /// </summary>
        public List<Objet> GetObjetImage(bool mask)
        {
            List<Objet> foundObjetImages = new List<Objet>();
            foreach (Objet child in this.Children)
            {
                if (child.Children.Count > 0)
                {
                    foundObjetImages.AddRange(child.GetObjetImage(mask));
                }
                else
                {
                    if (child.Type == "LMIMG.DLL")
                    {
                        string masks = child.PropertyBag.FindValue("masks");
                        if (mask)
                            foundObjetImages.Add(child);
                        else
                        {
                            if (String.IsNullOrEmpty(masks) || masks == "[]")
                                foundObjetImages.Add(child);
                        }
                    }
                    else if (child.Type == "LMBOX.DLL")
                    {
                        if (child.GetImagePath() != "")
                            foundObjetImages.Add(child);
                    }

                }
            }
            return foundObjetImages;
        }
    }

    public class Palette
    {
        public int ID { get; set; }

        public string Name { get; set; }

        public virtual ICollection<PaletteColor> PaletteColors { get; set; }

        public Palette()
        {
            PaletteColors = new List<PaletteColor>();
        }

    }

    public class PaletteColor
    {
        public int ID { get; set; }
        public int IndexInPalette { get; set; }
        public string Name { get; set; }
        public int R { get; set; }
        public int G { get; set; }
        public int B { get; set; }
        public int A { get; set; }
    }

    public class PresetObj
    {
        public int ID { get; set; }
        public string Name { get; set; }
        public string Version { get; set; }
        public int ObjID { get; set; }
        public virtual Objet Obj { get; set; }
        public string ThumbnailUrl { get; set; }
        public PresetObj()
        {

        }
    }

    public class Projet
    {
        public int ID { get; set; }
        public string Name { get; set; }
        public string Version { get; set; }

        public virtual ICollection<Objet> Objets { get; set; }

        /// <summary>
        /// Menus is not set by the constructor, so GetMenus needs it to have been assigned, for
        /// example by deserialization.
        /// </summary>
        public virtual ICollection<Menu> Menus { get; set; }
        public string DefaultPageName { get; set; }

        [JsonIgnore]
        public DateTime LastModified { get; set; }

        public int UserID { get; set; }

        public virtual Palette Palette { get; set; }

        public Projet()
        {
            Objets = new List<Objet>();
        }

        /// <summary>
        /// Zeroes the project, palette and palette-colour IDs, and resets every top-level object
        /// tree with project id 0. Palette must be non-null, and Menus are not reset.
        /// </summary>
        public void Reset()
        {
            ID = 0;
            Palette.ID = 0;
            foreach (PaletteColor pc in this.Palette.PaletteColors)
            {
                pc.ID = 0;
            }
            foreach (Objet o in Objets)
            {
                o.Reset(projetId: 0);
            }
        }

        /// <summary>
        /// Falls back to "Template" when the palette name is null; Palette itself must be set.
        /// </summary>
        public string getPaletteName() {
            return Palette.Name ?? "Template";
        }

        /// <summary>
        /// For each page, rewrites bgImgSrc into the project image folder, keeping only its last
        /// path segment. With ID 12, C:\pics\sky.jpg becomes /projects/12/images/sky.jpg.
        /// solution_path is joined to the value by plain concatenation.
        /// </summary>
        public void BgImageToSolutionRoot(string solution_path)
        {
            var Pages = this.GetPages();
            foreach (Objet page in Pages)
            {
                string bgimgsrc = page.PropertyBag.FindValue("bgImgSrc");
                bool isUrl = Uri.TryCreate(bgimgsrc, UriKind.Absolute, out Uri uri)
                    && (uri.Scheme == Uri.UriSchemeHttp || uri.Scheme == Uri.UriSchemeHttps);
                // The rewrite to the project image folder is skipped when the value is an
                // http(s) URL or exists as a file under solution_path. Empty values are
                // never changed.
                if (!(File.Exists(solution_path + bgimgsrc) || isUrl) && !bgimgsrc.Equals(""))
                {
                    if (!bgimgsrc.Equals(""))
                    {
                        bgimgsrc = string.Format("/projects/{0}/images/" + new DirectoryInfo(bgimgsrc).Name, this.ID);
                    }

                    page.PropertyBag.SetValue("bgImgSrc", bgimgsrc);
                }
            }
        }

        /// <summary>
        /// Only top-level objects are searched, so a page must sit directly in Objets to be found.
        /// </summary>
        public List<Objet> GetPages()
        {
            return this.Objets.Where(t => t.Type == "LMPAGE.DLL").ToList();
        }

        /// <summary>
        /// Returns the first page without children, or null when every page has content.
        /// </summary>
        public Objet GetEmptyPage()
        {
            return this.GetPages().Where(t => t.Children.Count() == 0).ToList().FirstOrDefault();
        }

        public List<Menu> GetMenus()
        {
            return this.Menus.Where(t => t.Type == "LMSimpleMenu.DLL").ToList();
        }

        /// <summary>
        /// Gives each page's unmasked images the theme files in turn, cycling with i % count: with
        /// 3 files and 5 images, the images get files 0, 1, 2, 0, 1. The cycle restarts on each
        /// page. path and theme are joined by plain concatenation, and an empty theme folder throws
        /// DivideByZeroException at the first such image.
        /// </summary>
        public void ChangeTheme(string theme, string path)
        {
            string[] img = Directory.GetFiles(path + theme);
            var pages = GetPages();
            foreach (Objet page in pages)
            {
                var imgs = page.GetObjetImage(false);
                for (int i = 0; i < imgs.Count; i++)
                {
                    Objet image = imgs[i];
                    // InnerPag is rewritten first because ReplaceInnerImg finds the old path
                    // through imgFile, which the next line overwrites.
                    image.ReplaceInnerImg(@".\images\" + new DirectoryInfo(img[i % img.Count()]).Name);
                    image.PropertyBag.SetValue("imgFile", (@".\images\" + new DirectoryInfo(img[i % img.Count()]).Name));
                }
            }
        }

        public string GetDefaultPageName()
        {
            if (this.DefaultPageName != null)
            {
                return this.DefaultPageName;
            }
            return "index.pag";
        }

        /// <summary>
        /// Cuts the name at its first dot and matches fileName against stem + ".pag", so
        /// "about.html" finds "about.pag". It falls back to the default page and then to the first
        /// page. First throws InvalidOperationException when there are no pages.
        /// </summary>
        public Objet GetPage(string name)
        {
            if (name.IndexOf(".") != -1)
            {
                name = name.Substring(0, name.IndexOf("."));
            }
            List<Objet> pages = this.GetPages();
            Objet ret = pages.Where(t => t.PropertyBag.FindValue("fileName") == name + ".pag").FirstOrDefault();
            if (ret == null)
            {
                ret = pages.Where(t => t.PropertyBag.FindValue("fileName") == this.GetDefaultPageName()).FirstOrDefault();
                if (ret == null)
                {
                    ret = pages.First();
                }
            }
            return ret;
        }

        /// <summary>
        /// Includes masked images, and only descendants of each top-level object, never the objects
        /// themselves.
        /// </summary>
        public List<Objet> GetObjetImages()
        {
            List<Objet> ret = new List<Objet>();
            foreach (Objet o in this.Objets)
            {
                ret.AddRange(o.GetObjetImage());
            }
            return ret;
        }

        /// <summary>
        /// Deserializes every file in the folder as a Projet. The first file read becomes the
        /// result, and each later file adds only its first Objet to it. An empty folder gives null,
        /// and a later file with no objects makes First throw.
        /// </summary>
        public static Projet ImportProject(string path)
        {
            string[] files = Directory.GetFiles(path);
            Projet shared = null;
            foreach (string file in files)
            {
                Projet p = Newtonsoft.Json.JsonConvert.DeserializeObject<Projet>(File.ReadAllText(file));
                if (shared == null)
                {
                    shared = p;
                }
                else
                {
                    shared.Objets.Add(p.Objets.First());
                }
            }
            return shared;
        }

        public void SetProperty(string key, string value)
        {
            foreach (Objet page in this.GetPages())
            {
                page.PropertyBag.SetValue(key, value);
            }
        }

        /// <summary>
        /// Merges bag into every page; SetValues skips title and fileName, so those stay per page.
        /// </summary>
        public void SetPropertyBag(PropertyBag bag)
        {
            foreach (Objet page in this.GetPages())
            {
                page.PropertyBag.SetValues(bag);
            }
        }

        public string GetImageDefault()
        {
            return "/Content/img/templates/default.png";
        }

    }

    public class Property
    {
        public int ID { get; set; }
        public string Name { get; set; }

        [JsonIgnore]
        private string _Value;
        public string Value
        {
            get { return this._Value; }
            set
            {
                // A null is stored as an empty string; a Property made with the parameterless
                // constructor still reads null until Value is assigned.
                if (value == null) this._Value = ""; else this._Value = value;

            }
        }

        [JsonIgnore]
        public virtual Objet Objet { get; set; }

        [JsonIgnore]
        public virtual Menu Menu { get; set; }

        public Property()
        {
        }

        public Property(string name, string value)
        {
            this.Value = value;
            this.Name = name;
        }
    }

    /// <summary>
    /// Ordered name/value list searched linearly by exact, case-sensitive Name; with duplicates,
    /// the first entry wins.
    /// </summary>
    public class PropertyBag : List<Property>
    {
        /// <summary>
        /// A missing name gives an empty string, so callers compare against "" rather than null.
        /// </summary>
        public string FindValue(string name)
        {
            var prop = FindByName(name);
            if (prop != null)
                return prop.Value;
            return "";
        }

        public Property FindByName(string name)
        {
            return this.Where(t => t.Name == name).FirstOrDefault();
        }

        /// <summary>
        /// Adds an entry when the name is absent, otherwise updates the first match.
        /// </summary>
        public void SetValue(string name, string value)
        {
            var propery = this.FindByName(name);
            if (propery == null)
                this.Add(new Property(name, value));
            else
            {
                if (propery.Value != value)
                    propery.Value = value;
            }
        }

        /// <summary>
        /// Copies each entry through SetValue except title and fileName, so a shared bag never
        /// renames or retitles the target.
        /// </summary>
        public void SetValues(PropertyBag bag)
        {
            var ignore = new string[]{
               "title",
               "fileName",
            };

            foreach (Property bagProp in bag)
            {
                if (!ignore.Contains(bagProp.Name))
                {
                    this.SetValue(bagProp.Name, bagProp.Value);
                }
            }
        }
    }
}
