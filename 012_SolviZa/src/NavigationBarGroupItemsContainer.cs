/*
 * Hosts a group's NavigationBarItem controls in a scrollable area, keeps track of the selected
 * item, and passes clicks and selection changes up to the owning GroupedNavigationBar, which is
 * reached only through Group. Each appearance or action setting has a local value and a
 * Get…Effective method that returns the bar's value instead when inheriting is on and a bar is
 * reachable. Adding or removing items hooks or unhooks their visibility events, updates the scroll
 * bar, asks the bar to recompute the group's preferred size and lays the control out again. In
 * design mode a 10-pixel hatched strip is kept at the bottom: it is added to the preferred size,
 * taken off the display rectangle and painted in the foreground, so all three must use the same
 * height.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace SolviZa
{
    /// <summary>
    /// Both type arguments are NavigationBarItem, so each item is its own control; the add and
    /// remove overrides below use only the first argument.
    /// </summary>
    [Designer("SolviZa.NavigationBarGroupItemsContainerDesigner, SolviZa.NavigationBar.Design, Version=4.3.0.0, Culture=neutral, PublicKeyToken=3a2b400713aae6e0")]
    [ToolboxBitmap(typeof(NavigationBarGroupItemsContainer), "ToolboxIcons.NavigationBarGroupItemsContainer.ico")]
    [ToolboxItem(true)]
    public class NavigationBarGroupItemsContainer : ItemScrollableControl<NavigationBarItem, NavigationBarItem>
    {
        /// <summary>
        /// Default display mode for items.
        /// </summary>
        public const GroupedNavigationBarItemDisplayMode DefaultItemDisplayMode = GroupedNavigationBarItemDisplayMode.SmallImageTextHorizontal;

        /// <summary>
        /// Default value of show action sign flag.
        /// </summary>
        public const bool DefaultShowItemExpandTips = true;

        /// <summary>
        /// Every route to the bar goes through this field, so while it is null the container uses
        /// only its own settings and selection.
        /// </summary>
        private NavigationBarGroup fGroup;

        /// <summary>
        /// Holds the selection only when there is no bar or the bar has GroupLocalRadioScope set;
        /// otherwise the getter ignores it.
        /// </summary>
        private NavigationBarItem selectedItem;

        private PropertyChangedEventHandler<NavigationBarItem> evSelectedItemChanged;

        /// <summary>
        /// While this is true and a bar is reachable, fItemActionMode is ignored by
        /// GetItemActionModeEffective.
        /// </summary>
        private bool fUseParentActionMode = true;
        private GroupedNavigationBarItemActionMode fItemActionMode = GroupedNavigationBarItemActionMode.RadioSelection;
        
        private EventHandler<GroupedNavigationBarItemEventArgs> evItemClick;

        /// <summary>
        /// These local appearance values are used only when UseParentAppearanceSettingsEffective is
        /// false; their initial values match the public defaults.
        /// </summary>
        private bool fUseParentAppearanceSettings = true;
        private Padding fItemPadding = DefaultItemPadding;
        private GroupedNavigationBarItemDisplayMode fItemDisplayMode = GroupedNavigationBarItemDisplayMode.SmallImageTextHorizontal;
        private bool fShowItemExpandTips = true;

        private Font fItemsFont;
        /// <summary>
        /// Lazily built from fItemsFont by ItemsNativeFont and rebuilt whenever that font reference
        /// changes.
        /// </summary>
        private NativeFont fItemsNativeFont;

        private EventHandler<GroupedNavigationBarItemEventArgs> evItemSelectionChanged;

        /// <summary>
        /// Default value of item padding.
        /// </summary>
        public static readonly Padding DefaultItemPadding = new Padding(3);

        #region PaintManager

        /// <summary>
        /// Gets the instance of IPaintManager interface that is used for drawing by this control.
        /// </summary>
        [Browsable(false)]
        public virtual INavigationBarGroupItemsContainerPaintManager PaintManager
        {
            // Throws InvalidCastException if the manager held by the base class does not implement
            // this interface.
            get { return (INavigationBarGroupItemsContainerPaintManager)base.PaintManager; }
        }

        /// <summary>
        /// Gets default size of the control.
        /// </summary>
        protected override Size DefaultSize
        {
            get { return new Size(200, 100); }
        }

        protected override IPaintManager GetPaintManager()
        {
            // Every container gets its manager from this static factory property instead of
            // building its own.
            return SolviZa.GroupedNavigationBar.NavigationBarPaintManagerFactory.NavigationBarGroupItemsContainerPaintManager;
        }

        #endregion

        /// <summary>
        /// The scroll bar is updated first, then the bar recomputes the group's preferred size,
        /// because a change in the visible set can change the group's height, and finally the
        /// control is laid out.
        /// </summary>
        private void ReflectItemVisibilityChanged()
        {
            UpdateVerticalScrollBar();

            if (Group != null && Group.GroupedNavigationBar != null)
            {
                Group.GroupedNavigationBar.ReflectGroupPreferredSizeChanged();
            }

            PerformLayout();
        }

        [Browsable(false)]
        public int VisibleItemCount
        {
            // Walks all items on each read; for example, three items with the second one hidden
            // gives 2.
            get
            {
                int visibleItemCount = 0;
                foreach (var item in Items)
                {
                    if (item.Visible)
                    {
                        visibleItemCount++;
                    }
                }
                return visibleItemCount;
            }
        }

        /// <summary>
        /// Returns null when there are no items or every item is hidden.
        /// </summary>
        public NavigationBarItem GetFirstVisibleItem()
        {
            foreach (var item in Items)
            {
                if (item.Visible)
                {
                    return item;
                }
            }
            return null;
        }

        /// <summary>
        /// The method group in this line binds to the two-argument overload further down, not to
        /// the parameterless one, because only that overload matches the event's delegate.
        /// </summary>
        protected override void OnItemAdded(NavigationBarItem item, NavigationBarItem itemControl)
        {
            item.VisibleChanged += ReflectItemVisibilityChanged;
            // Gives the item a back reference to this container; it is cleared again on removal.
            item.ItemsContainer = this;
            ReflectItemVisibilityChanged();
        }

        protected override void OnItemRemoved(NavigationBarItem item, NavigationBarItem itemControl)
        {
            // Unsubscribes the same overload so a removed item no longer triggers re-layout here.
            item.VisibleChanged -= ReflectItemVisibilityChanged;            
            item.ItemsContainer = null;
            ReflectItemVisibilityChanged();
        }

        /// <summary>
        /// A visibility change leads to re-layout only while the container is inside a minimized
        /// Outlook popup that is visible or hiding; in any other case the change is ignored here,
        /// although adding or removing an item always reflects.
        /// </summary>
        private void ReflectItemVisibilityChanged(object sender, EventArgs e)
        {
            if (IsOutlookMinimizedMod())
            {
                ReflectItemVisibilityChanged();
            }
        }

        private bool IsOutlookMinimizedMod()
        {
            // Only the direct parent is checked; any other parent, including none, gives false.
            var outlookParent = Parent as NavigationBarOutlookMinimizedContentPopupChildControl;
            if (outlookParent == null)
            {
                return false;
            }

            return outlookParent.Popup.VisibleOrHiding;
        }

        #region Group

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public NavigationBarGroup Group
        {
            get { return fGroup; }
            // A plain assignment that neither notifies anyone nor lays the control out again.
            set { fGroup = value; }
        }

        [Browsable(false)]
        public GroupedNavigationBar GroupedNavigationBar
        {
            get
            {
                if (Group == null)
                {
                    return null;
                }

                return Group.GroupedNavigationBar;
            }
        }

        #endregion

        #region SelectedItem

        /// <summary>
        /// Gets or sets the selected item.
        /// </summary>
        [Description("Gets or sets the selected item.")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public NavigationBarItem SelectedItem
        {
            // There are three cases: with no bar, or with a bar using group-local scope, the local
            // field is returned; otherwise the bar's selection is returned, which can belong to
            // another group.
            get
            {
                if (GroupedNavigationBar != null)
                {
                    if (GroupedNavigationBar.GroupLocalRadioScope)
                    {
                        return selectedItem;
                    }

                    return GroupedNavigationBar.SelectedItem;
                }

                return selectedItem;
            }

            set
            {
                // With a bar using global scope, setting is handed over completely, so nothing is
                // invalidated and this container's SelectedItemChanged is not raised from this
                // path.
                if (GroupedNavigationBar != null && !GroupedNavigationBar.GroupLocalRadioScope)
                {
                    GroupedNavigationBar.SelectedItem = value;
                    return;
                }                

                // The value is not compared first: setting the item that is already selected still
                // invalidates it twice and raises the event with that same item as the old value.
                NavigationBarItem oldSelectedItem = selectedItem;
                selectedItem = value;

                if (oldSelectedItem != null)
                {
                    oldSelectedItem.Invalidate();
                }

                if (selectedItem != null)
                {
                    selectedItem.Invalidate();
                }

                // The arguments carry only the old item; handlers read the new one from
                // SelectedItem. Subscribers run before the virtual hook.
                if (evSelectedItemChanged != null)
                {
                    evSelectedItemChanged(this, new PropertyChangedEventArgs<NavigationBarItem>(oldSelectedItem));
                }

                OnSelectedItemChanged(oldSelectedItem);
            }
        }

        protected virtual void OnSelectedItemChanged(NavigationBarItem oldValue)
        {
        }

        /// <summary>
        /// Occurs when the selected item changes.
        /// </summary>
        [Description("Occurs when the selected item changes.")]
        [Category("Behavior")]
        public event PropertyChangedEventHandler<NavigationBarItem> SelectedItemChanged
        {
            add
            {
                evSelectedItemChanged += value;
            }
            remove
            {
                evSelectedItemChanged -= value;
            }
        }

        #endregion

        #region ItemClick

        [Description("Occurs when an item is clicked in the Action action mode.")]
        [Category("Behavior")]
        public event EventHandler<GroupedNavigationBarItemEventArgs> ItemClick
        {
            add
            {
                evItemClick += value;
            }
            remove
            {
                evItemClick -= value;
            }
        }

        /// <summary>
        /// Order matters: the enclosing popup is hidden first, then the bar's click handling runs,
        /// then the virtual hook, then the ItemClick event. With no bar, only the hook and the
        /// event run.
        /// </summary>
        protected internal void InvokeItemClick(NavigationBarItem item)
        {
            GroupedNavigationBar navigationBar = this.GroupedNavigationBar;
            if (navigationBar != null)
            {
                // Closing the popup needs all four conditions: Outlook behavior mode, a minimized
                // bar, its content popup open, and this container shown inside a popup.
                if (navigationBar.BehaviorMode == GroupedNavigationBarBehaviorMode.Outlook &&
                    navigationBar.Minimized &&
                    navigationBar.IsOutlookMinimizedContentPopupOpen &&
                    IsInPopup)
                {
                    Popup parentPopup = Popup.GetParentPopup(this);
                    if (parentPopup != null)
                    {
                        parentPopup.Hide();
                    }
                }

                this.GroupedNavigationBar.InvokeItemClick(item);
            }
            
            OnItemClick(item);

            if (evItemClick != null)
            {
                evItemClick(this, new GroupedNavigationBarItemEventArgs(item));
            }
        }

        protected virtual void OnItemClick(NavigationBarItem item)
        {
        }

        #endregion

        protected override void PaintBackground(PaintEventArgs e)
        {
            // The standard background is painted first, and the paint manager then draws the
            // container background over it.
            PaintStandardBackground(e);
            PaintManager.PaintContainerBackground(this, e.Graphics);
        }

        #region ItemActionMode

        [DefaultValue(true)]
        [Category("Behavior")]
        [Description("Gets or sets the boolean value that determines if the items should use the action from the parent navigation bar.")]
        public bool UseParentActionMode
        {
            get { return fUseParentActionMode; }
            // Changing this flag does not repaint or lay out anything, unlike changing
            // ItemActionMode.
            set { fUseParentActionMode = value; }
        }

        /// <summary>
        /// When inheriting, the bar is read through Group; with no group or no bar, the
        /// container's own mode is used.
        /// </summary>
        public GroupedNavigationBarItemActionMode GetItemActionModeEffective()
        {
            if (GroupedNavigationBar != null && UseParentActionMode)
            {
                return GroupedNavigationBar.ItemActionMode;
            }

            return ItemActionMode;
        }

        [Description("Gets or sets action mode for the items.")]
        [DefaultValue(typeof(GroupedNavigationBarItemActionMode), "RadioSelection")]
        [Category("Behavior")]
        public GroupedNavigationBarItemActionMode ItemActionMode
        {
            get { return fItemActionMode; }
            // Equal values return early; otherwise only the content rectangle is invalidated, with
            // no re-layout.
            set
            {
                if (fItemActionMode == value)
                {
                    return;
                }
                fItemActionMode = value;
                Invalidate(ContentRectangle);
            }
        }

        #endregion

        #region ItemPadding

        [DefaultValue(true)]
        [Category("Behavior")]
        [Description("Gets or sets a boolean flag that determines if the items should use appearance settings from the parent navigation bar.")]
        public bool UseParentAppearanceSettings
        {
            get { return fUseParentAppearanceSettings; }
            // Switching between local and inherited settings does not repaint or lay out anything
            // by itself.
            set { fUseParentAppearanceSettings = value; }
        }

        protected bool UseParentAppearanceSettingsEffective
        {
            // Both the flag and a reachable bar are needed, so a container with no group uses its
            // local settings even when the flag is true.
            get { return UseParentAppearanceSettings && GroupedNavigationBar != null; }
        }

        /// <summary>
        /// Padding is serialized only when it differs from the default of 3 on every side.
        /// </summary>
        public bool ShouldSerializeItemPadding()
        {
            return fItemPadding != DefaultItemPadding;
        }

        [Description("Gets or sets padding for the items.")]
        [Category("Appearance")]
        public Padding ItemPadding
        {
            get { return fItemPadding; }
            // The new value is always stored, but re-layout happens only when local values are in
            // effect; while inheriting, the value is kept for later.
            set
            {
                if (fItemPadding == value)
                {
                    return;
                }

                fItemPadding = value;
                if (!UseParentAppearanceSettingsEffective)
                {
                    NotifyItemsAppearanceSettingsChanged();
                }
            }
        }

        /// <summary>
        /// The bar's group size is recomputed before this control is laid out and repainted, so the
        /// group's height follows the new item size.
        /// </summary>
        private void NotifyItemsAppearanceSettingsChanged()
        {
            if (GroupedNavigationBar != null)
            {
                GroupedNavigationBar.ReflectGroupPreferredSizeChanged();
            }

            this.PerformLayout();
            Invalidate();
        }

        public Padding GetItemPaddingEffective()
        {
            if (UseParentAppearanceSettingsEffective)
            {
                return GroupedNavigationBar.ItemPadding;
            }
            return ItemPadding;
        }

        #endregion

        #region ItemDisplayMode

        [Description("Gets or sets display mode for the items.")]
        [DefaultValue(typeof(GroupedNavigationBarItemDisplayMode), "SmallImageTextHorizontal")]
        [Category("Appearance")]
        public GroupedNavigationBarItemDisplayMode ItemDisplayMode
        {
            get { return fItemDisplayMode; }
            set
            {
                if (fItemDisplayMode == value)
                {
                    return;
                }
                fItemDisplayMode = value;
                if (!UseParentAppearanceSettingsEffective)
                {
                    NotifyItemsAppearanceSettingsChanged();
                }
            }
        }

        [Category("Appearance")]
        [DefaultValue(true)]
        public bool ShowItemExpandTips
        {
            get { return fShowItemExpandTips; }
            set
            {
                if (fShowItemExpandTips == value)
                {
                    return;
                }
                fShowItemExpandTips = value;
                if (!UseParentAppearanceSettingsEffective)
                {
                    NotifyItemsAppearanceSettingsChanged();
                }
            }
        }

        public GroupedNavigationBarItemDisplayMode GetItemDisplayModeEffective()
        {
            if (UseParentAppearanceSettingsEffective)
            {
                return GroupedNavigationBar.ItemDisplayMode;
            }
            return ItemDisplayMode;
        }

        public bool GetShowItemExpandTipsEffective()
        {
            if (UseParentAppearanceSettingsEffective)
            {
                return GroupedNavigationBar.ShowItemExpandTips;
            }
            return ShowItemExpandTips;
        }

        #endregion

        #region Font

        [DefaultValue(null)]
        [Category("Appearance")]
        [Description("Gets or sets a font for the items.")]
        public Font ItemsFont
        {
            get { return fItemsFont; }
            set
            {
                if (fItemsFont == value)
                {
                    return;
                }
                fItemsFont = value;
                if (!UseParentAppearanceSettingsEffective)
                {
                    NotifyItemsAppearanceSettingsChanged();
                }
            }
        }

        public Font GetItemsFontEffective()
        {
            if (UseParentAppearanceSettingsEffective)
            {
                return GroupedNavigationBar.ItemsFont;
            }
            return ItemsFont;
        }

        [Browsable(false)]
        public NativeFont ItemsNativeFont
        {
            get
            {
                // Built from the local ItemsFont, not the effective one; a null font returns null
                // without touching the cache.
                Font font = ItemsFont;
                if (font == null)
                {
                    return null;
                }

                // The cache changes when the Font reference differs, and the old native font is
                // disposed first, so callers should not hold the returned object across font
                // changes or dispose it themselves.
                if (fItemsNativeFont == null || fItemsNativeFont.Font != font)
                {
                    if (fItemsNativeFont != null)
                    {
                        fItemsNativeFont.Dispose();
                    }

                    fItemsNativeFont = new NativeFont(font);
                }

                return fItemsNativeFont;
            }
        }

        public NativeFont GetItemsNativeFontEffective()
        {
            if (UseParentAppearanceSettingsEffective)
            {
                return GroupedNavigationBar.ItemsNativeFont;
            }
            return ItemsNativeFont;
        }

        #endregion

        #region Preferred size and layout

        public override Size GetPreferredSize(Size proposedSize)
        {
            // For example, a base height of 100 becomes 110 in design mode, leaving room for the
            // strip.
            Size retVal = base.GetPreferredSize(proposedSize);

            if (IsInDesignMode)
            {
                retVal.Height += 10;
            }

            return retVal;
        }

        protected override void OnPaintForeground(PaintEventArgs e)
        {
            if (IsInDesignMode)
            {
                // The strip spans the full width and covers the last 10 pixels: with a client
                // height of 110 it runs from y = 100 to 110.
                Rectangle r = ClientRectangle;
                Rectangle mr = new Rectangle(r.Left, r.Bottom - 10, r.Width, 10);

                using (Brush b = new HatchBrush(HatchStyle.DarkUpwardDiagonal, Color.Gray, SystemColors.Control))
                {
                    e.Graphics.FillRectangle(b, mr);
                }

                ISelectionService eselserv = Site.GetService(typeof(ISelectionService)) as ISelectionService;
                if (eselserv != null)
                {
                    // The dotted outline is drawn only while the designer does not have this
                    // component selected.
                    if (!eselserv.GetComponentSelected(this))
                        ControlPaint.DrawBorder(e.Graphics, r, Color.Gray, ButtonBorderStyle.Dotted);
                }
            }
        }

        public override Rectangle DisplayRectangle
        {
            get
            {
                Rectangle retVal = base.DisplayRectangle;

                if (IsInDesignMode)
                {
                    // The display rectangle loses the same 10 pixels, so items are not laid out
                    // over the strip.
                    retVal.Height -= 10;
                }

                return retVal;
            }
        }

        #endregion

        /// <summary>
        /// The bar is notified before this container's ItemSelectionChanged handlers run; without a
        /// bar only the event is raised.
        /// </summary>
        internal void InvokeItemSelectionChanged(NavigationBarItem item)
        {
            if (GroupedNavigationBar != null)
            {
                GroupedNavigationBar.InvokeOnSelectedItemChanged(item);
            }

            if (evItemSelectionChanged != null)
            {
                evItemSelectionChanged(this, new GroupedNavigationBarItemEventArgs(item));
            }
        }

        /// <summary>
        /// Occurs when selection status of a child item changes.
        /// </summary>
        [Description("Occurs when selection status of a child item changes.")]
        public event EventHandler<GroupedNavigationBarItemEventArgs> ItemSelectionChanged
        {
            add
            {
                evItemSelectionChanged += value;
            }
            remove
            {
                evItemSelectionChanged -= value;
            }
        }
    }
}
