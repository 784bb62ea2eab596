/*
 * One icon button in the icon row, standing for a single group. It paints the group's icon
 * centred, takes its size from the icon bar's GetButtonSize, and mirrors the group's tooltip into
 * its screen tip. A left click makes its group the bar's expanded group, and in design mode it
 * also moves the designer's selection.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel.Design;

namespace SolviZa {
    [ToolboxItem(false)]
    public class NavigationBarOutlookIconBarHeaderButton : Control {
        public readonly NavigationBarOutlookIconBar IconBar;
        public readonly NavigationBarGroup Group;
        public readonly GroupedNavigationBar GroupedNavigationBar;

        public NavigationBarOutlookIconBarHeaderButton(GroupedNavigationBar groupedNavigationBar, NavigationBarOutlookIconBar iconBar, NavigationBarGroup group) {
            GroupedNavigationBar = groupedNavigationBar;
            IconBar = iconBar;
            Group = group;
            // The tip is copied once before subscribing so the button has the right text from the
            // start.
            Group_ToolTipChanged();
            Group.ToolTipChanged += new EventHandler(Group_ToolTipChanged);
            AutoSize = true;
        }

        void Group_ToolTipChanged(object sender, EventArgs e) {
            Group_ToolTipChanged();
        }

        void Group_ToolTipChanged() {
            ScreenTip.Text = Group.ToolTip;
        }

        protected override void OnPaintForeground(PaintEventArgs e) {
            Image image = IconBar.GetButtonIconImage(Group);
            if (image == null)
                return;
            Rectangle bounds = DisplayRectangle;
            Size imageSize = ContentScale.ScaleImageSize(image.Size);
            // Centres the scaled icon: bounds 40x30 and an icon 16x16 put it at offset 12,7.
            Rectangle imageBounds = new Rectangle(new Point(bounds.Left + (bounds.Width - imageSize.Width) / 2, bounds.Top + (bounds.Height - imageSize.Height) / 2), imageSize);
            e.Graphics.DrawImage(image, imageBounds);
        }

        public override Size GetPreferredSize(Size proposedSize) {
            return IconBar.GetButtonSize(Group);
        }

        protected override void OnMouseDown(MouseEventArgs e) {
            if (Enabled && e.Button == System.Windows.Forms.MouseButtons.Left) {
                // At run time clicks are ignored when the bar forbids user expansion; design-mode
                // clicks are always handled.
                if (IsInDesignMode || !GroupedNavigationBar.DoNotExpandOrCollapseGroupsByUserActions) {
                    if (IsInDesignMode) {
                        if (GroupedNavigationBar.Site == null)
                            return;
                        // Without a site or a selection service, the click does nothing in design
                        // mode.
                        var s = GroupedNavigationBar.Site.GetService(typeof(ISelectionService)) as ISelectionService;
                        if (s == null)
                            return;
                        // The bar is selected first, the group expanded, then the group selected,
                        // so the designer ends with the group as the selection.
                        s.SetSelectedComponents(new[] { GroupedNavigationBar });
                        GroupedNavigationBar.ExpandedGroup = Group;
                        s.SetSelectedComponents(new[] { Group });
                    }
                    else
                        GroupedNavigationBar.ExpandedGroup = Group;
                    // Handled clicks return without calling the base method; other buttons and
                    // disabled clicks fall through to it.
                    return;
                }
            }
            base.OnMouseDown(e);
        }

        protected override void PaintBackground(PaintEventArgs e) {
            PaintStandardBackground(e);
            GroupedNavigationBar.PaintManager.PaintOutlookIconBarHeaderButtonBackground(this, e.Graphics);
        }
    }
}
