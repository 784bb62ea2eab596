// The menu editor (009): the host's own menu object on the page (drawn, saved and exported by the
// host, here a small plug-in over the CLMMenu stand-in), with the part's tab (TabMenu) and
// property grid (NETComClass); a new menu opens the part's dialog (NETComClass.ModifyDialog), and
// the last menu can be saved as a new template (FormTemplate).
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using KernelManageObject;
using LMHYPMENUWRP11;
using LMHypKernelWrp11;
using LMWebCreatorMenuRes11;

namespace Host
{
    public static partial class Screens
    {
        /// <summary>The host's menu object as the editor sees it: drawn, its tab and grid, saved with the page and exported.</summary>
        public class MenuObject : CLMManageObject
        {
            private CLMMenu m_menu;
            public override void Init(object objet) { m_privateobjectwrp = objet; m_menu = (CLMMenu)objet; }
            public override string ObjectName => m_menu.objectname;
            public override string SetPageMarkerTag() => "MENU {";
            public override void Draw(Graphics graf, int xi, int yi, int wi, int hi) => m_menu.Draw(graf, xi, yi);
            public override void ReGenerate() => m_menu.RecalcWH();
            public override void ShowTabElement(TabPage tab) => tab.Controls.Add(new TabMenu(m_menu) { Dock = DockStyle.Fill });
            public override object GetPropertyClass()
            {
                var props = new NETComClass();
                object menu = m_menu;
                return props.SetObject(ref menu) ? props : null;
            }
            public override bool Save(KernFileIO.KernFileIO fio) { fio.WriteString(m_menu.SaveJson()); return true; }
            public override bool Load(KernFileIO.KernFileIO fio)
            {
                string json = null;
                if (!fio.LoadStringW(ref json)) return false;
                m_menu.LoadJson(json);
                return true;
            }
            public override void CopyFrom(CLMManageObject obj) => ((MenuObject)obj).m_menu.CopyTo(m_menu);

            /// <summary>The root items as links, each in its normal look.</summary>
            public override bool ExportHTMLLayoutObjectPre(KernFileIO.KernFileIO fio, string strFrameStart, string strFrameEnd, string alt, string userid, ref int tab)
            {
                var boxes = m_menu.LayoutItems();
                fio.WriteString("<div id='" + userid + "'>");
                m_menu.GetMenuItemsCount(out int n);
                for (int i = 0; i < n; i++)
                {
                    m_menu.GetMenuItem(i, out CLMMenuItem item);
                    item.GetBranch(out CLMBranch branch);
                    var p = m_menu.GetItemProps(item, false);
                    string bg = p.BgColorInvisible ? "transparent" : "rgb(" + p.BgColorStr + ")";
                    fio.WriteString("<a id='" + userid + "_" + item.LogicalName + "' href='" + System.Net.WebUtility.HtmlEncode(branch.GetLinkToForjQuery()) + "' style='position:absolute;left:" + boxes[i].X + "px;top:" + boxes[i].Y
                        + "px;width:" + boxes[i].Width + "px;height:" + boxes[i].Height + "px;line-height:" + boxes[i].Height + "px;text-align:center;background:" + bg + ";color:rgb(" + p.TextColorStr + ");text-decoration:none'>"
                        + System.Net.WebUtility.HtmlEncode(item.CaptionNormal) + "</a>");
                }
                fio.WriteString("</div>");
                return true;
            }
        }

        private static string Lang(CLMKernel kernel)
        {
            kernel.GetAppliactionLanguage(out string lang);
            return lang;
        }

        internal static string DescribeMenu(CLMMenu menu)
        {
            menu.GetMenuItemsCount(out int n);
            string text = menu.objectname + " " + menu.w + "x" + menu.h + ", " + (menu.Orientation == 0 ? "horizontal" : "vertical") + ", style " + menu.Style
                + ", frame " + menu.frameStyle + "/" + menu.frameWidth + ", template '" + menu.MenuFilename + "'";
            for (int i = 0; i < n; i++)
            {
                menu.GetMenuItem(i, out CLMMenuItem item);
                item.GetBranch(out CLMBranch branch);
                item.GetToolTip(out CLMToolTip tip);
                text += "\n " + item.LogicalName + ": '" + item.CaptionNormal + "' / '" + item.CaptionRollover + "' -> " + branch.LinkTo + (tip.Message != "" ? " (" + tip.Message + ")" : "")
                    + (item.IsOverride ? " override bg " + item.PropsNormal.BgColorStr : "");
            }
            return text;
        }

        /// <summary>A new menu on the page, set up in the menu dialog; cancelling takes it away again.</summary>
        private static readonly Entry s_newMenu = Register("Menu: new...", "new-menu", (kernel, owner) =>
        {
            var menu = kernel.AddMenu(new MenuObject(), 10, 10 + 40 * kernel.GetMenuNo());
            object param = menu;
            if (new NETComClass().ModifyDialog(ref param, Lang(kernel)))
            {
                menu.RecalcWH();
                kernel.ReflectSizeChange(menu.objectname);
                Report(owner, "Menu", DescribeMenu(menu));
            }
            else
            {
                kernel.Objects.Remove(menu);
                kernel.RegenerateObjects();
                Console.WriteLine("Menu: cancelled, " + menu.objectname + " not placed");
            }
        });

        /// <summary>The last menu's tab and property grid, as the editor shows them for a selected menu.</summary>
        private static readonly Entry s_menuTab = Register("Menu: tab and properties...", "menu-tab", (kernel, owner) =>
        {
            var menu = kernel.Objects.OfType<CLMMenu>().LastOrDefault() ?? kernel.AddMenu(new MenuObject());
            using (var form = new Form { Text = "Menu " + menu.objectname, Size = new Size(460, 640), StartPosition = FormStartPosition.CenterScreen })
            {
                var grid = new PropertyGrid { Dock = DockStyle.Fill };
                var tab = new TabPage();
                menu.ManageObject.ShowTabElement(tab);
                var top = new Panel { Dock = DockStyle.Top, Height = 200 };
                foreach (Control c in tab.Controls.Cast<Control>().ToList()) top.Controls.Add(c);
                var props = (NETComClass)menu.ManageObject.GetPropertyClass();
                props.Init(kernel, grid);
                grid.SelectedObject = props;
                form.Controls.Add(grid);
                form.Controls.Add(top);
                if (owner == null) form.ShowDialog(); else form.ShowDialog(owner);
            }
            Report(owner, "Menu", DescribeMenu(menu));
        });

        /// <summary>The last menu saved as a new template of the project, named in FormTemplate.</summary>
        private static readonly Entry s_menuTemplate = Register("Menu: save as template...", "menu-template", (kernel, owner) =>
        {
            var menu = kernel.Objects.OfType<CLMMenu>().LastOrDefault();
            if (menu == null) { Report(owner, "Menu template", "no menu on the page"); return; }
            var combo = new ComboBox();
            combo.Items.AddRange(Directory.GetFiles(kernel.ScnPath, "*.MNU").Select(f => (object)Path.GetFileNameWithoutExtension(f)).ToArray());
            string[] lang = (Lang(kernel) + "-").Split('-');
            using (var form = new FormTemplate(ref combo, lang[0], lang[1], kernel))
            {
                if (form.ShowDialog(owner) != DialogResult.OK) return;
                menu.MenuFilename = kernel.ScnPath + combo.SelectedItem + ".MNU";
                menu.SaveEx();
                Report(owner, "Menu template", menu.MenuFilename);
            }
        });
    }
}
