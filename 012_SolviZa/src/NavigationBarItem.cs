using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace SolviZa
{
    /// <summary>
    /// Represents an element of group (item) that can be placed in navigation bar.
    /// </summary>
    [ToolboxItem(false)]
    public class NavigationBarItem : Control
    {
        #region Fields

        private ScreenTipPopup navigationBarExpandTip;
        private NavigationBarGroupItemsContainer navigationBarGroupItemsContainer;
        private System.Windows.Forms.Timer hoverTimer;
        private Point? lastMousePosition;
        private bool pressed;
        private bool isSelected;

        #endregion

        #region Public Static Methods

        /// <summary>
        /// Gets navigation bar item displaymode (effective), taking into account inheritance of property by item's 
        /// parent items containers.
        /// </summary>
        /// <returns>The value, representing navigation bar item displaymode effective.</returns>
        public GroupedNavigationBarItemDisplayMode GetDisplayMode()
        {
            // An item outside any container falls back to text-only display.
            if (ItemsContainer == null)
            {
                return GroupedNavigationBarItemDisplayMode.TextWithoutImage;
            }

            return ItemsContainer.GetItemDisplayModeEffective();
        }

        /// <summary>
        /// Gets a boolean value indicating whether item should show expand tips 
        /// when user hovers mouse over item and item's large or small image fully 
        /// displays item's text.
        /// </summary>
        /// <returns>The value indicating whether to show expand tips when user hovers mouse over item.</returns>
        public bool GetShowExpandTips()
        {
            if (ItemsContainer == null)
            {
                // Without a container, expand tips default to on.
                return true;
            }

            return ItemsContainer.GetShowItemExpandTipsEffective();
        }
        #endregion

        #region Constructor
        /// <summary>
        /// Initializes a new instance of the <see cref="NavigationBarItem"/> class.
        /// </summary>
        public NavigationBarItem()
        {
        }
        /// <summary>
        /// Initializes a new instance of the <see cref="NavigationBarItem"/> class.
        /// </summary>
        /// <param name="text">The text data of type String.</param>
        /// <param name="smallImage">The image for small image mode (16x16 image is recommended).</param>
        /// <param name="largeImage">The image for large image mode (32x32 image is recommended).</param>
        public NavigationBarItem(String text, Image smallImage, Image largeImage)
            : this()
        {
            this.Text = text;

            this.DefaultSmallImage = smallImage;
            this.DefaultLargeImage = largeImage;
        }
        #endregion

        #region Public Properties

        /// <summary>
        /// Gets or sets the <see cref="NavigationBarGroupItemsContainer"/> corresponding to this item.
        /// </summary>
        /// <value></value>
        [System.ComponentModel.Browsable(false), 
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public NavigationBarGroupItemsContainer ItemsContainer
        {
            get
            {
                return this.navigationBarGroupItemsContainer;
            }
            set
            {
                this.navigationBarGroupItemsContainer = value;
            }
        }
        #endregion

        #region Protected Methods

        /// <summary>
        /// Raises event <see cref="NavigationBarItem.TextChanged"/>.
        /// </summary>
        /// <param name="e">An event arguments instance.</param>
        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);

            // Changing the text changes the measured size, so the layout must be rebuilt, not just
            // repainted.
            this.ForceUpdateContainerLayout();
        }
        /// <summary>
        /// Forces the update of container layout.
        /// </summary>
        private void ForceUpdateContainerLayout()
        {
            if (this.GroupedNavigationBar != null)
            {
                // The whole bar is told that the group's preferred size changed before the
                // container is laid out again, so that the group can resize to fit the new item
                // size.
                this.GroupedNavigationBar.ReflectGroupPreferredSizeChanged();
                this.ItemsContainer.PerformLayout();

                this.GroupedNavigationBar.Refresh();
            }
            else if (this.ItemsContainer != null)
            {
                this.ItemsContainer.PerformLayout();
                this.ItemsContainer.Refresh();
            }
        }
        /// <summary>
        /// Raises event <see cref="NavigationBarItem.LargeImagesChanged"/>.
        /// </summary>
        /// <param name="e">An event arguments instance.</param>
        protected override void OnLargeImagesChanged(ControlImagesChangedEventArgs e)
        {
            base.OnLargeImagesChanged(e);

            this.ForceUpdateContainerLayout();
        }
        /// <summary>
        /// Raises event <see cref="NavigationBarItem.SmallImagesChanged"/>.
        /// </summary>
        /// <param name="e">An event arguments instance.</param>
        protected override void OnSmallImagesChanged(ControlImagesChangedEventArgs e)
        {
            base.OnSmallImagesChanged(e);

            this.ForceUpdateContainerLayout();
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Gets the grouped navigation bar that is ultimately containing this navigation bar item.
        /// </summary>
        /// <value></value>
        [Browsable(false)]
        public GroupedNavigationBar GroupedNavigationBar
        {
            get
            {
                if (this.ItemsContainer == null)
                {
                    return null;
                }

                return this.ItemsContainer.GroupedNavigationBar;
            }
        }

        /// <summary>
        /// Gets navigation bar item padding (effective), taking into account inheritance of property by item's 
        /// parent items containers.
        /// </summary>
        /// <returns>The value, representing navigation bar item padding.</returns>
        public Padding GetPadding()
        {
            if (ItemsContainer == null)
            {
                return this.Padding;
            }

            // Inside a container, the container's effective padding wins and the item's own
            // Padding is ignored.
            return ItemsContainer.GetItemPaddingEffective();
        }
        /// <summary>
        /// Gets native font of navigation bar item (effective), taking into account inheritance of property by item's 
        /// parent items containers.
        /// </summary>
        /// <returns>The navigation bar item native font.</returns>
        public NativeFont GetItemsNativeFont()
        {
            if (ItemsContainer == null)
            {
                return this.NativeFont;
            }

            // The container font is used when it has one; otherwise the item keeps its own font.
            NativeFont itemsNativeFontEffective = ItemsContainer.GetItemsNativeFontEffective();
            if (itemsNativeFontEffective != null)
            {
                return itemsNativeFontEffective;
            }

            return this.NativeFont;
        }
        #endregion

        #region Protected Events

        /// <summary>
        /// Raises event <see cref="MouseDown"/>.
        /// </summary>
        /// <param name="e">An instance of type <see cref="MouseEventArgs"/>, represents event arguments for "Mouse down" action.</param>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);

            if (!this.Enabled)
            {
                return;
            }

            if (e.Button != MouseButtons.Left)
            {
                return;
            }

            GroupedNavigationBarItemActionMode actionMode = this.GetActionMode();
            switch (actionMode)
            {
                case GroupedNavigationBarItemActionMode.Action:
                    {
                        // Action items capture the mouse so that the matching MouseUp arrives even
                        // if the pointer leaves the item.
                        this.Pressed = true;
                        this.Capture = true;

                        break;
                    }

                case GroupedNavigationBarItemActionMode.RadioSelection:
                    {
                        // The item is scrolled into view before the selection changes, so the
                        // newly selected item is visible when observers are notified.
                        this.EnsureVisible();
                        this.Selected = true;

                        break;
                    }

                case GroupedNavigationBarItemActionMode.Selection:
                    {
                        this.EnsureVisible();
                        this.Selected = !this.Selected;

                        break;
                    }
            }
        }
        /// <summary>
        /// Raises event <see cref="MouseUp"/>.
        /// </summary>
        /// <param name="e">An instance of type <see cref="MouseEventArgs"/>, represents event arguments for "Mouse up" action.</param>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);

            if (!this.Enabled)
            {
                return;
            }

            if (e.Button != MouseButtons.Left)
            {
                return;
            }

            GroupedNavigationBarItemActionMode actionMode = this.GetActionMode();
            // Only action items finish on mouse up; selection items already changed state on mouse
            // down.
            if (actionMode != GroupedNavigationBarItemActionMode.Action)
            {
                return;
            }

            this.Capture = false;
            // The click is raised only after the pressed state is cleared, so handlers see the
            // item in its normal state.
            this.Pressed = false;

            if (this.ItemsContainer != null)
            {
                this.ItemsContainer.InvokeItemClick(this);
            }
        }
        /// <summary>
        /// Raises event <see cref="MouseMove"/>
        /// </summary>
        /// <param name="e">An instance of type <see cref="MouseMove"/>, represents event arguments for "Mouse move" action.</param>
        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);

            if (this.Enabled)
            {
                this.DisplayExpandTipIfNeeded();
            }
        }

        /// <summary>
        /// Raises event <see cref="HoveredChanged"/>.
        /// </summary>
        /// <param name="e">An instance of type <see cref="EventArgs"/>, represents event arguments for "Hovered state changed" action.</param>
        protected override void OnHoveredChanged(EventArgs e)
        {
            base.OnHoveredChanged(e);

            if (!this.GetShowExpandTips())
            {
                return;
            }

            if (this.Hovered)
            {
                // Clearing the stored position makes the first tick record a baseline instead of
                // treating the item as moved.
                this.lastMousePosition = null;

                // The timer polls every 50 ms for movement of the item on screen, for example
                // while scrolling, which raises no mouse event.
                this.hoverTimer = new System.Windows.Forms.Timer();
                this.hoverTimer.Interval = 50;
                this.hoverTimer.Tick += new System.EventHandler(this.hoverTimer_Tick);

                this.hoverTimer.Start();
            }
            else if (this.hoverTimer != null)
            {
                this.hoverTimer.Stop();
                // The timer is disposed on unhover so that a new one created on the next hover
                // does not leave the old one running.
                this.hoverTimer.Dispose();
                this.hoverTimer = null;
            }
        }
        /// <summary>
        /// Handles the tick event of hover timer.
        /// </summary>
        /// <param name="sender">The timer.</param>
        /// <param name="e">An event arguments instance.</param>
        void hoverTimer_Tick(object sender, EventArgs e)
        {
            // The timer is stopped while the tick runs and restarted in finally, so an exception
            // or a slow tick cannot cause overlapping ticks.
            this.hoverTimer.Stop();

            try
            {
                if (this.lastMousePosition == null)
                {
                    this.lastMousePosition = this.PointToScreen(Point.Empty);
                    return;
                }

                if (!this.lastMousePosition.Equals(this.PointToScreen(Point.Empty)))
                {
                    // When the item has moved, a visible tip is hidden and rebuilt so that it
                    // follows the item's new screen position.
                    this.lastMousePosition = this.PointToScreen(Point.Empty);

                    if ((this.navigationBarExpandTip != null) && (this.navigationBarExpandTip.Visible))
                    {
                        this.navigationBarExpandTip.Hide();
                        this.navigationBarExpandTip = null;

                        this.DisplayExpandTipIfNeeded();
                    }
                }
            }
            finally
            {
                this.hoverTimer.Start();
            }
        }
        /// <summary>
        /// Invokes method that displays item expand tip if needed.
        /// </summary>
        protected virtual void DisplayExpandTipIfNeeded()
        {
            if (!this.GetShowExpandTips())
            {
                return;
            }

            // Only one tip exists at a time; it is cleared on mouse leave or when the item moves.
            if (this.navigationBarExpandTip != null)
            {
                return;
            }

            if (this.ItemsContainer == null)
            {
                return;
            }

            Size textPreferredSize;
            Rectangle textRect;
            Rectangle imageRect;

            using (Graphics g = this.CreateGraphics())
            {
                this.ItemsContainer.PaintManager.GetItemPartsBounds(this, g, out textRect, out imageRect);
                this.ItemsContainer.PaintManager.MeasureItem(this, out textPreferredSize);
            }

            Boolean isTextTruncated = false;

            Point tipLocation;
            // In image-only modes the text width is zero, so this branch is taken only in modes
            // that lay out text and only when the text does not fit.
            if (textPreferredSize.Width > textRect.Width)
            {
                tipLocation = this.PointToScreen(textRect.Location);
                isTextTruncated = true;
            }
            else
            {
                GroupedNavigationBarItemDisplayMode displayMode = this.GetDisplayMode();
                if ((displayMode == GroupedNavigationBarItemDisplayMode.LargeImage) ||
                    (displayMode == GroupedNavigationBarItemDisplayMode.SmallImage))
                {
                    // For image-only items the tip is placed to the right of the image, at its
                    // vertical middle.
                    tipLocation = this.PointToScreen(
                        imageRect.Location + new Size(
                                                 imageRect.Width,
                                                 imageRect.Height / 2));
                }
                else
                {
                    // Text that fits in a text mode needs no tip.
                    return;
                }
            }

            ScreenTipData expandTip = new ScreenTipData(this, false);
            expandTip.Text = this.Text;

            this.navigationBarExpandTip = new ScreenTipPopup(expandTip, tipLocation, false/*regularStyle*/);
            this.navigationBarExpandTip.AllowAnimation = false;

            if (isTextTruncated)
            {
                Size navigationBarExpandTipPreferredSize = this.navigationBarExpandTip.PreferredSize;
                // The offset moves the tip up by half the height difference, so it sits centered
                // over the cut-off text.
                tipLocation.Y -= ((navigationBarExpandTipPreferredSize.Height - textRect.Height) / 2);

                this.navigationBarExpandTip.PlacementOffset = new Size(tipLocation);
            }

            this.navigationBarExpandTip.Show(null, true);
        }
        /// <summary>
        /// Invoked on mouse leave.
        /// </summary>
        /// <param name="e">An event arguments instance.</param>
        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);

            if (this.navigationBarExpandTip != null)
            {
                if (this.navigationBarExpandTip.Visible)
                {
                    this.navigationBarExpandTip.Hide();
                }

                // The reference is cleared even when the tip is already hidden, so that the next
                // hover can show a new one.
                this.navigationBarExpandTip = null;
            }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Makes item visible in navigation bar.
        /// </summary>
        public void EnsureVisible()
        {
            if (this.ItemsContainer == null)
            {
                return;
            }

            GroupedNavigationBar behavior = this.GroupedNavigationBar;
            // In synchronized scrolling the bar itself scrolls to the item; otherwise only the
            // item's own container does.
            if (behavior == null || (behavior.BehaviorMode != GroupedNavigationBarBehaviorMode.SynchronizedScrollingMode))
            {
                this.ItemsContainer.EnsureItemVisible(this);
            }
            else
            {
                behavior.EnsureItemVisible(this);
            }
        }
        /// <summary>
        /// Gets navigation bar item action mode (effective), taking into account inheritance of property by item's 
        /// parent items containers..
        /// </summary>
        /// <returns>The value, representing navigation bar item action mode effective.</returns>
        private GroupedNavigationBarItemActionMode GetActionMode()
        {
            if (this.ItemsContainer != null)
            {
                return this.ItemsContainer.GetItemActionModeEffective();
            }

            // Without a container, items behave as toggles.
            return GroupedNavigationBarItemActionMode.Selection;
        }
        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets a value indicating whether item is pressed.
        /// </summary>
        [Browsable(false), 
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool Pressed
        {
            get
            {
                return this.pressed;
            }
            set
            {
                if (this.pressed == value)
                {
                    return;
                }

                this.pressed = value;
                this.Invalidate();
            }
        }
        
        /// <summary>
        /// Gets or sets a value indicating whether item is selected.
        /// </summary>
        [Browsable(false), 
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool Selected
        {
            get
            {
                // Action items are never reported as selected, and setting Selected on them is
                // ignored.
                if (this.GetActionMode() == GroupedNavigationBarItemActionMode.Action)
                {
                    return false;
                }

                if (this.GetActionMode() == GroupedNavigationBarItemActionMode.Selection)
                {
                    return this.isSelected;
                }

                // In radio mode, selection is derived from the container's single SelectedItem,
                // which is how only one item per group is kept selected.
                return (this.ItemsContainer != null) &&
                       (this.ItemsContainer.SelectedItem == this);
            }
            set
            {
                if (this.GetActionMode() == GroupedNavigationBarItemActionMode.Action)
                {
                    return;
                }

                if (this.GetActionMode() == GroupedNavigationBarItemActionMode.Selection)
                {
                    if (this.isSelected == value)
                    {
                        return;
                    }

                    this.isSelected = value;
                    this.Invalidate();
                }
                else
                {
                    if (this.ItemsContainer != null)
                    {
                        // Setting false in radio mode changes nothing, although the notifications
                        // below are still raised.
                        if (value)
                        {
                            if (this.ItemsContainer.SelectedItem == this)
                            {
                                return;
                            }

                            this.ItemsContainer.SelectedItem = this;
                        }
                    }
                }

                if (this.ItemsContainer != null)
                {
                    this.ItemsContainer.InvokeItemSelectionChanged(this);
                }

                if (SelectionChanged != null)
                {
                    SelectionChanged(this, EventArgs.Empty);
                }
            }
        }
        /// <summary>
        /// Occurs when <see cref="NavigationBarItem.Selected"/> property value changes.
        /// </summary>
        [Description("Occurs when Selected property value changes.")]
        public event EventHandler SelectionChanged;
        #endregion

        #region Public Methods
        /// <summary>
        /// Retrieves the size of a rectangular area into which a control can be fitted.
        /// </summary>
        /// <param name="proposedSize">The custom-sized area for a control.</param>
        /// <returns>An ordered pair of type <see cref="System.Drawing.Size"/> representing the width and height of a rectangle.</returns>
        public override Size GetPreferredSize(Size proposedSize)
        {
            if (this.ItemsContainer != null)
            {
                Size itemPreferredSize;
                return this.ItemsContainer.PaintManager.MeasureItem(this, out itemPreferredSize);
            }

            return Size.Empty;
        }

        /// <summary>
        /// Paints the foreground of this control.
        /// </summary>
        /// <param name="e">An instance of type <see cref="System.Windows.Forms.PaintEventArgs"/>, The object containing the container and graphics with which to paint the item with.</param>
        protected override void OnPaintForeground(PaintEventArgs e)
        {
            if (this.ItemsContainer != null)
            {
                this.ItemsContainer.PaintManager.PaintItemForeground(this, e.Graphics);
            }

            if (Control.IsInDesignMode)
            {
                // The dotted border marks unselected items at design time; selected ones already
                // get the designer's own selection frame.
                ISelectionService ss = this.Site.GetService(typeof(ISelectionService)) as ISelectionService; // Getting SelectionService
                if ((ss != null) && (!ss.GetComponentSelected(this)))
                {
                    ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, Color.Gray, ButtonBorderStyle.Dotted);
                }
            }
        }
        /// <summary>
        /// Paints the background of this control.
        /// </summary>
        /// <param name="e">A <see cref="System.Windows.Forms.PaintEventArgs"/> that contains the corontainer and graphics with which to paint the item with.</param>
        protected override void PaintBackground(PaintEventArgs e)
        {
            // The standard background is painted first so that the theme glyph is drawn over it.
            this.PaintStandardBackground(e);

            if (this.ItemsContainer != null)
            {
                this.ItemsContainer.PaintManager.PaintItemBackground(this, e.Graphics);
            }
        }
        #endregion
    }
}
