// The editor window: the page drawn with each object's Draw, the Insert menu, the selected
// object's tab and property grid, and File Open/Save/Export and Edit Copy/Paste.
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using LMHypKernelWrp11;

namespace Host
{
    public class EditorForm : Form
    {
        private readonly CLMKernel m_kernel;
        private readonly Panel m_page = new DoubleBufferedPanel { Dock = DockStyle.Fill, BackColor = Color.White, AutoScroll = true };
        private readonly TabControl m_tabs = new TabControl { Dock = DockStyle.Fill };
        // The tabs keep their own height on pages that scroll, so each is usable in the default window size.
        private readonly TabPage m_objectTab = new TabPage("Object") { AutoScroll = true };
        private readonly LanneTec.LMTabGeneral m_general = new LanneTec.LMTabGeneral { Dock = DockStyle.Top };
        private readonly LanneTec.LMTabPosition m_position = new LanneTec.LMTabPosition { Dock = DockStyle.Top };
        private readonly LanneTec.LMTabActionOnly m_actions = new LanneTec.LMTabActionOnly { Dock = DockStyle.Top };
        private readonly LanneTec.LMTabRollOver m_rollOver = new LanneTec.LMTabRollOver { Dock = DockStyle.Top };
        private readonly LanneTec.LMTabAction m_events = new LanneTec.LMTabAction { Dock = DockStyle.Top };
        private readonly PropertyGrid m_grid = new PropertyGrid { Dock = DockStyle.Bottom, Height = 260 };
        private CLMObject m_selected;
        private CLMObject m_copied;

        public EditorForm(CLMKernel kernel)
        {
            m_kernel = kernel;
            Text = "Page editor - " + kernel.PageFilename;
            Size = new Size(1200, 800);

            var menu = new MenuStrip();
            var file = new ToolStripMenuItem("&File");
            file.DropDownItems.Add("&Open...", null, (s, e) => OpenPage());
            file.DropDownItems.Add("&Save", null, (s, e) => Run(() => { CommitTabs(); m_kernel.SavePage(m_kernel.PageFilename); }));
            file.DropDownItems.Add("Save &As...", null, (s, e) => SavePageAs());
            file.DropDownItems.Add("&Export...", null, (s, e) => ExportPage());
            file.DropDownItems.Add("E&xit", null, (s, e) => Close());
            var edit = new ToolStripMenuItem("&Edit");
            edit.DropDownItems.Add("&Undo", null, (s, e) => { m_kernel.Undo(); Select(m_selected); });
            edit.DropDownItems.Add("&Copy", null, (s, e) => m_copied = m_selected);
            edit.DropDownItems.Add("&Paste", null, (s, e) => Paste());
            var insert = new ToolStripMenuItem("&Insert");
            foreach (var entry in PageObjects.All.OrderBy(e => e.Name))
                insert.DropDownItems.Add(entry.Name, null, (s, e) => Run(() => Select(Program.Insert(m_kernel, entry.DllName))));
            if (PageObjects.All.Count == 0)
                insert.DropDownItems.Add(new ToolStripMenuItem("(no page objects)") { Enabled = false });
            var screens = new ToolStripMenuItem("&Screens");
            foreach (var entry in Screens.All.OrderBy(e => e.Menu))
                screens.DropDownItems.Add(entry.Menu, null, (s, e) => Run(() => { entry.Open(m_kernel, this); Select(m_selected); m_page.Invalidate(); }));
            if (Screens.All.Count == 0)
                screens.DropDownItems.Add(new ToolStripMenuItem("(no screens)") { Enabled = false });
            menu.Items.AddRange(new ToolStripItem[] { file, edit, insert, screens });

            m_tabs.TabPages.Add(m_objectTab);
            foreach (var (text, tab) in new (string, Control)[] { ("General", m_general), ("Position", m_position), ("Actions", m_actions), ("Roll-over", m_rollOver), ("Events", m_events) })
            {
                var page = new TabPage(text) { AutoScroll = true };
                page.Controls.Add(tab);
                m_tabs.TabPages.Add(page);
            }
            m_general.SetKernel(m_kernel);
            m_position.SetKernel(m_kernel);
            m_actions.SetKernel(m_kernel);
            m_rollOver.SetKernel(m_kernel);
            // A preview finished on a worker thread reports its change there: redraw on the window's thread.
            Action redraw = () => { m_page.Invalidate(); m_grid.Refresh(); };
            m_kernel.Changed += (s, e) =>
            {
                if (!InvokeRequired) redraw();
                else if (IsHandleCreated) BeginInvoke(redraw);
            };
            m_tabs.Deselected += (s, e) => CommitTab(e.TabPage);
            // Mono drops a scrolled page's scroll bar when the page is hidden: it is laid out again when shown.
            // The page is filled once it is visible (Mono raises Selected before), so its tab's own Visible reads true.
            m_tabs.SelectedIndexChanged += (s, e) => { m_tabs.SelectedTab?.PerformLayout(); ShowTab(m_tabs.SelectedTab); };
            var side = new Panel { Dock = DockStyle.Right, Width = 420 };
            side.Controls.Add(m_tabs);
            side.Controls.Add(m_grid);
            Controls.Add(m_page);
            Controls.Add(side);
            Controls.Add(menu);
            MainMenuStrip = menu;

            m_page.Paint += PaintPage;
            m_page.MouseDown += (s, e) => Select(m_kernel.Objects.LastOrDefault(o => new Rectangle(o.x, o.y, o.w, o.h).Contains(e.Location)));
        }

        private void PaintPage(object sender, PaintEventArgs e)
        {
            var page = m_kernel.PageObject;
            m_kernel.FindColorInPalette(page.BGColor, out double _, out int r, out int g, out int b, out int _, -1);
            using (var brush = new SolidBrush(Color.FromArgb(r, g, b)))
                e.Graphics.FillRectangle(brush, 0, 0, page.w, page.h);
            string bgFile = page.BackgroundFile.Replace('\\', System.IO.Path.DirectorySeparatorChar);
            if (bgFile != "" && System.IO.File.Exists(bgFile))
                using (var img = Image.FromFile(bgFile))
                    e.Graphics.DrawImage(img, 0, 0, img.Width, img.Height);
            foreach (var obj in m_kernel.Objects)
            {
                obj.ManageObject.Draw(e.Graphics, obj.x, obj.y, obj.w, obj.h);
                if (obj == m_selected)
                    e.Graphics.DrawRectangle(Pens.DodgerBlue, obj.x - 1, obj.y - 1, obj.w + 1, obj.h + 1);
            }
        }

        /// <summary>
        /// The actions, roll-over and events tabs share the page script: a tab is filled from it and
        /// activated when shown, and only the shown tab writes its lists back, when left. The actions
        /// and roll-over tabs are hidden before the object fills them: one it left hidden is skipped.
        /// </summary>
        private void CommitTabs() => CommitTab(m_tabs.SelectedTab);

        private void CommitTab(TabPage page)
        {
            if (m_selected == null || page == null) return;
            if (page.Contains(m_actions) && m_actions.Visible) m_actions.OK();
            else if (page.Contains(m_rollOver) && m_rollOver.Visible) m_rollOver.OK();
            else if (page.Contains(m_events)) m_events.OK();
        }

        private void ShowTab(TabPage page)
        {
            if (m_selected == null || page == null) return;
            if (page.Contains(m_actions) && m_actions.Visible) m_selected.ManageObject.SetTabActions(m_actions);
            else if (page.Contains(m_rollOver) && m_rollOver.Visible) m_selected.ManageObject.SetTabRollOver(m_rollOver);
            else if (page.Contains(m_events))
            {
                m_selected.GetEventsName(out string[] events);
                m_selected.GetEventsDescription(out string[] descriptions);
                m_events.SetTabActionData("en", "en", m_kernel, m_selected, "", true, true, events, descriptions);
                m_events.m_blnInitDone = false;
                m_events.ActivateForm();
            }
        }

        /// <summary>Shows the object's own tab and its property class.</summary>
        private void Select(CLMObject obj)
        {
            if (obj != m_selected) CommitTabs();
            m_selected = obj;
            m_objectTab.Controls.Clear();
            m_grid.SelectedObject = null;
            m_actions.Visible = m_rollOver.Visible = false;
            if (obj != null)
            {
                var m = obj.ManageObject;
                m.ShowTabElement(m_objectTab);
                m.SetTabOptions(m_general);
                m.SetTabPosition(m_position);
                m.SetTabActions(m_actions);
                m.SetTabRollOver(m_rollOver);
                if (m_tabs.SelectedTab.Contains(m_events)) ShowTab(m_tabs.SelectedTab);
                var props = m.GetPropertyClass();
                (props as LanneTec.ClassBasePropertiesObject)?.Init(m_kernel, m_grid);
                m_grid.SelectedObject = props;
            }
            m_page.Invalidate();
        }

        private void Paste()
        {
            if (m_copied == null) return;
            Run(() =>
            {
                var copy = Program.Insert(m_kernel, m_copied.dllname);
                copy.ManageObject.CopyFrom(m_copied.ManageObject);
                copy.x = m_copied.x + 10;
                copy.y = m_copied.y + 10;
                copy.w = m_copied.w;
                copy.h = m_copied.h;
                m_kernel.ReflectPropertyChange(copy.objectname);
                Select(copy);
            });
        }

        private void OpenPage()
        {
            using (var dlg = new OpenFileDialog { Filter = "Pages|*.pag" })
            {
                if (dlg.ShowDialog(this) != DialogResult.OK) return;
                Run(() =>
                {
                    // The shown tab writes into the page it was filled from, before the other page comes.
                    Select(null);
                    var failed = m_kernel.LoadPage(dlg.FileName);
                    if (failed.Count > 0) MessageBox.Show(this, "Not loaded: " + string.Join(", ", failed));
                    Text = "Page editor - " + m_kernel.PageFilename;
                    m_page.Invalidate();
                });
            }
        }

        private void SavePageAs()
        {
            using (var dlg = new SaveFileDialog { Filter = "Pages|*.pag", FileName = m_kernel.PageFilename })
            {
                if (dlg.ShowDialog(this) != DialogResult.OK) return;
                Run(() => m_kernel.SavePage(dlg.FileName));
                Text = "Page editor - " + m_kernel.PageFilename;
            }
        }

        private void ExportPage()
        {
            using (var dlg = new FolderBrowserDialog())
            {
                if (dlg.ShowDialog(this) != DialogResult.OK) return;
                // With no folder picked, OK takes the dialog's first entry: its root folder.
                string folder = dlg.SelectedPath != "" ? dlg.SelectedPath : Environment.GetFolderPath(dlg.RootFolder);
                m_kernel.WebPath = folder.TrimEnd('/', '\\') + System.IO.Path.DirectorySeparatorChar;
                Run(() => MessageBox.Show(this, "Exported " + m_kernel.ExportPage()));
            }
        }

        private void Run(Action action)
        {
            try { action(); }
            catch (Exception ex) { MessageBox.Show(this, ex.Message, Text); }
        }

        private class DoubleBufferedPanel : Panel
        {
            public DoubleBufferedPanel() { DoubleBuffered = true; }
        }
    }
}
