// LanneTec's (015) choosers and dialogs that the host opens itself: the image, tile and sound
// libraries, the page and anchor choosers, the object chooser, the external link of the page,
// the menu files, the palettes, the colour masks, an open-file dialog and the grid preferences.
// What was chosen is written on the output and, with the editor open, shown.
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using LanneTec;
using LMHypKernelWrp11;

namespace Host
{
    public static partial class Screens
    {
        private static void Report(IWin32Window owner, string title, string result)
        {
            Console.WriteLine(title + ": " + result);
            if (owner != null) MessageBox.Show(owner, result, title);
        }

        private static string Describe(FormSelectImage.LibImage image) =>
            image.Filename + string.Concat(image.Masks.Cast<FormSelectImage.Mask>().Select(m => "\n mask " + m.Color + ": " + m.Filename));

        private static readonly Entry s_imageLibrary = Register("Image library...", "image-library", (kernel, owner) =>
        {
            using (var form = new FormSelectImage())
                if (form.ShowDialog(owner) == DialogResult.OK && form.m_ImageSelect != null)
                    Report(owner, "Image library", Describe(form.m_ImageSelect));
        });

        // The library functions own their dialog to the first open form.
        private static readonly Entry s_tileLibrary = Register("Tile library...", "tile-library", (kernel, owner) => WithOpenForm(() =>
        {
            FormSelectImage.LibImage image = null;
            if (new Util().GetImageTileFromLibrairie(null, ref image)) Report(owner, "Tile library", Describe(image));
        }));

        private static readonly Entry s_soundLibrary = Register("Sound library...", "sound-library", (kernel, owner) => WithOpenForm(() =>
        {
            string sound = null;
            if (new Util().GetSoundFromLibrairie(null, ref sound)) Report(owner, "Sound library", sound);
        }));

        private static readonly Entry s_pageChooser = Register("Page chooser...", "page-chooser", (kernel, owner) =>
        {
            using (var form = new FormPageChooser { PageName = kernel.PageFilename })
                if (form.ShowDialog(owner) == DialogResult.OK) Report(owner, "Page", form.PageName);
        });

        private static readonly Entry s_anchorChooser = Register("Anchor chooser...", "anchor-chooser", (kernel, owner) =>
        {
            using (var form = new FormAnchorChooser(kernel))
                if (form.ShowDialog(owner) == DialogResult.OK) Report(owner, "Anchor", form.AnchorName);
        });

        private static readonly Entry s_anchorPageChooser = Register("Anchor on a page...", "anchor-page-chooser", (kernel, owner) =>
        {
            using (var form = new FormAnchorPageChooser { AnchorName = "" })
                if (form.ShowDialog(owner) == DialogResult.OK) Report(owner, "Anchor", form.AnchorName);
        });

        private static readonly Entry s_objectChooser = Register("Object chooser...", "object-chooser", (kernel, owner) =>
        {
            using (var form = new FormObjectChooser(kernel, true, ""))
                if (form.ShowDialog(owner) == DialogResult.OK) Report(owner, "Object", form.ObjectName);
        });

        /// <summary>The page's own link leads to the URL typed; Edit Undo takes it back.</summary>
        private static readonly Entry s_url = Register("Page link URL...", "url", (kernel, owner) =>
        {
            kernel.PageObject.GetBranch(0, out CLMBranch branch);
            using (var form = new FormURL(ref kernel))
            {
                form.SetBranch(branch);
                if (form.ShowDialog(owner) != DialogResult.OK) return;
                kernel.PushUndoLink(branch, false);
                branch.LinkTo = form.txtURL.Text;
                Report(owner, "Page link", branch.LinkTo);
            }
        });

        /// <summary>As the menu editor does, with the project's first menu file as the current one.</summary>
        private static readonly Entry s_menus = Register("Menu files...", "menus", (kernel, owner) =>
        {
            string current = Directory.GetFiles(kernel.ScnPath, "*.MNU").Select(Path.GetFullPath).FirstOrDefault() ?? "";
            using (var form = new FormSelectMenu(kernel.ScnPath, current))
                if (form.ShowDialog(owner) == DialogResult.OK) Report(owner, "Menu", form.Filename);
        });

        /// <summary>As the palette tab does; a project always has its palette file.</summary>
        private static readonly Entry s_palettes = Register("Palettes...", "palettes", (kernel, owner) =>
        {
            if (!File.Exists(kernel.PaletteFilename)) kernel.SaveTemplateColors(kernel.ScnPath + "default.LMPAL");
            using (var form = new FormSelectPalette())
            {
                if (form.ShowDialog(owner) != DialogResult.OK) return;
                kernel.PushUndoPalette(false);
                kernel.PaletteFilename = (string)form.ListBoxPalettes.SelectedItem;
                Report(owner, "Palette", kernel.PaletteFilename);
            }
        });

        private static readonly Entry s_masks = Register("Colour masks...", "masks", (kernel, owner) =>
        {
            using (var form = new FormMaskAdmin())
            {
                form.Init(kernel);
                if (form.ShowDialog(owner) != DialogResult.OK) return;
                string masks = "";
                for (int i = 0; i < (int)form.GetMaskCount(); i++)
                {
                    string colour = null, source = null;
                    form.GetMask(i, ref colour, ref source);
                    masks += "\n mask " + colour + ": " + source;
                }
                Report(owner, "Colour masks", form.Source + masks);
            }
        });

        /// <summary>Each kind of file remembers its folder in the kernel: the next dialog opens there.</summary>
        private static readonly Entry s_openImage = Register("Open image file...", "open-image", (kernel, owner) =>
        {
            string filename = "";
            string file = new ClassOpenFile { m_kernel = kernel }.GetImageFile(owner, ref filename, false);
            string folder = null;
            kernel.GetOpenFileInitialDirectory("Path_Images", ref folder);
            if (file != "") Report(owner, "Image file", file + "\n(folder remembered: " + folder + ")");
        });

        private static readonly Entry s_grid = Register("Grid preferences...", "grid", (kernel, owner) =>
        {
            int Setting(string key, int value) { kernel.GetApplicationData(key, out string s); return int.TryParse(s, out int v) ? v : value; }
            using (var form = new FormGridPreferences(Setting("GridWidth", 10), Setting("GridHeight", 10), Setting("SnapToGrid", 0) != 0))
            {
                if (form.ShowDialog(owner) != DialogResult.OK) return;
                kernel.SetApplicationData("GridWidth", form.GridWidth.ToString());
                kernel.SetApplicationData("GridHeight", form.GridHeight.ToString());
                kernel.SetApplicationData("SnapToGrid", form.SnapToGrid ? "1" : "0");
                Report(owner, "Grid", form.GridWidth + " x " + form.GridHeight + (form.SnapToGrid ? ", snap to grid" : ""));
            }
        });
    }
}
