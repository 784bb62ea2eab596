/*
 * Defines the header control of a NavigationBarGroup and the expand button it contains. The header
 * subscribes to the group's title, tooltip, expanded and content-control events so it can repaint
 * and keep its screen tip in step. It uses the owning bar's PaintManager for measuring, painting
 * and placing the button. A left press on the header or its button goes through
 * HandleLeftMouseButtonDown, which toggles the group at run time and, in the designer, changes the
 * selection around the toggle.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;

namespace SolviZa
{
    /// <exclude/> 
    public class NavigationBarGroupHeader : Control
    {
        #region Construction
        /// <summary>
        /// Sizing, layout, painting and clicks all read Group.GroupedNavigationBar without a null
        /// check, so the group must be attached to a bar before those run.
        /// </summary>
        public readonly NavigationBarGroup Group;

        private readonly NavigationBarGroupHeaderExpandButton _expandButton;
		
        public NavigationBarGroupHeader(NavigationBarGroup group)
        {
            Group = group;

            // The tooltip is copied into the screen tip once before subscribing, so the initial
            // text shows without waiting for a ToolTipChanged event.
            OnScreenTipTextChanged();

            Group.ContentControlChanged += GroupOnigurationChanged;
            Group.ExpandedChanged += GroupExpandedChanged;
            Group.TitleChanged += OnTitleChanged;
            Group.ToolTipChanged += OnScreenTipTextChanged;

            SetStyle(ControlStyles.Selectable, true);

            SuspendLayout();
            try
            {
                _expandButton = new NavigationBarGroupHeaderExpandButton(this);
                Controls.Add(_expandButton);
            }
            finally
            {
                ResumeLayout(false);
            }
		}

        private void OnScreenTipTextChanged(object sender, EventArgs e)
        {
            OnScreenTipTextChanged();
        }

        private void OnScreenTipTextChanged()
        {
            ScreenTip.Text = Group.ToolTip;
        }
        #endregion Construction
        
        /// <summary>
        /// Also reports hovered while the pointer is over the expand button, so the header and its
        /// button count as one hover area.
        /// </summary>
        public override bool Hovered
        {
            get
            {
                if (base.Hovered)
                    return true;

                return _expandButton.Hovered;
            }
        }

        /// <exclude/>
        private void OnTitleChanged(object sender, EventArgs e)
        {
            Invalidate();
        }

        /// <exclude/>
        private void GroupExpandedChanged(object sender, EventArgs e)
        {
            Invalidate();
        }

        /// <exclude/>
        private void GroupOnigurationChanged(object sender, EventArgs e)
        {
            Invalidate();
        }

        /// <exclude/>
        public override Size GetPreferredSize(System.Drawing.Size proposedSize)
        {
            // Uses the minimized or the normal measurement according to the bar's state. A
            // non-null height from GetCustomGroupHeaderHeight replaces the measured height but
            // keeps the width: measured 120x24 with a custom height of 32 gives 120x32.
            var paintManager = Group.GroupedNavigationBar.PaintManager;
            Size result;
            if (Group.GroupedNavigationBar.Minimized)
            {
                result = paintManager.MeasureGroupHeaderMinimized(this);
            }
            else
            {
                result = paintManager.MeasureGroupHeader(this);
            }
            var desiredHeight = Group.GroupedNavigationBar.GetCustomGroupHeaderHeight(Group);
            if (desiredHeight != null)
            {
                result = new Size(result.Width, desiredHeight.Value);
            }
            return result;
        }

        /// <exclude/>
        protected override void OnLayout(LayoutEventArgs levent)
        {
            Group.GroupedNavigationBar.PaintManager.LayoutGroupHeaderExpandButton(this, _expandButton);
        }

        /// <exclude/>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (!Enabled || e.Button != MouseButtons.Left)
                return;

            HandleLeftMouseButtonDown();
        }

	    internal void ToggleGroupExpanded()
	    {
	        // Toggles through the group's Expanded property so its mode rules apply. Because the
	        // setter may refuse the change, Expanded is read again below instead of assuming the
	        // flip happened.
	        Group.Expanded = !Group.Expanded;
	        if (Group.GroupedNavigationBar.BehaviorMode == GroupedNavigationBarBehaviorMode.Windows)
	        {
	            // Only in Windows mode is the bar asked to ensure the toggled group is visible.
	            Group.GroupedNavigationBar.EnsureGroupVisible(Group);
	        }

            // If the group is expanded while the bar is minimized, the minimized content popup is
            // opened.
            if (Group.Expanded && Group.GroupedNavigationBar.Minimized)
            {
                Group.GroupedNavigationBar.IsOutlookMinimizedContentPopupOpen = true;
            }
	    }

	    /// <exclude/>
        protected override void OnPaintForeground(PaintEventArgs e)
        {
            var paintManager = Group.GroupedNavigationBar.PaintManager;
            if (Group.GroupedNavigationBar.Minimized)
            {
                paintManager.PaintGroupHeaderForegroundMinimized(this, e.Graphics);
            }
            else
            {
                paintManager.PaintGroupHeaderForeground(this, e.Graphics);    
            }
            
            // Drawn after the normal foreground so the designer selection mark sits on top.
            OnPaintForegroundDesignMode(e);
        }

		/// <exclude/>
        private void OnPaintForegroundDesignMode(PaintEventArgs e)
        {
            var site = Group.Site;
            // Nothing extra is drawn unless the group is sited in design mode and a selection
            // service is available.
            if (site == null || !site.DesignMode) 
                return;

            var selectionService = (ISelectionService)site.GetService(typeof(ISelectionService));
            if (selectionService == null)
                return;

            if (selectionService.GetComponentSelected(Group))
            {
                GraphicsUtilities.DrawDesignerSelectionMark(this, e.Graphics);
            }
        }

        /// <exclude/>
		public NavigationBarGroupHeaderExpandButton ExpandButton
        {
            get { return _expandButton; }
        }

        /// <exclude/>
        protected override void PaintBackground(PaintEventArgs e)
		{
			PaintStandardBackground(e);

            var paintManager = Group.GroupedNavigationBar.PaintManager;
            paintManager.PaintGroupHeaderBackground(this, e.Graphics);
        }

	    public void HandleLeftMouseButtonDown()
	    {
            var groupedNavigationBar = Group.GroupedNavigationBar;
            // && binds tighter than ||, so a disabled header always stops here, while
            // DoNotExpandOrCollapseGroupsByUserActions blocks only outside design mode. The
            // Enabled check is repeated because the expand button calls this method directly.
            if (!Enabled || !Control.IsInDesignMode && groupedNavigationBar.DoNotExpandOrCollapseGroupsByUserActions)
				return;
			
            if (IsInDesignMode)
			{
                if (groupedNavigationBar.Site != null)
			    {
                    var selectionService = groupedNavigationBar.Site.GetService(typeof(ISelectionService)) as ISelectionService;
                    if (selectionService != null)
			        {
                        // In the designer the bar is selected first, the group is toggled only in
                        // Outlook mode, and then the group is selected, so the group ends up as
                        // the selection. Without a site or selection service a designer click does
                        // nothing.
                        selectionService.SetSelectedComponents(new IComponent[]{groupedNavigationBar});
                        if (Group.GroupedNavigationBar.BehaviorMode == GroupedNavigationBarBehaviorMode.Outlook)
                        {
                            ToggleGroupExpanded();
                        }
                        selectionService.SetSelectedComponents(new IComponent[]{Group});
                    }
			    }
			}
			else
			{
			    ToggleGroupExpanded();
			}   
        }
    }

    /// <exclude/>
    public class NavigationBarGroupHeaderExpandButton : Control
    {
		#region Construction
        /// <summary>
        /// The button reaches the bar through Header.Group, so the same attached-group requirement
        /// applies to it.
        /// </summary>
        public readonly NavigationBarGroupHeader Header;

		public NavigationBarGroupHeaderExpandButton(NavigationBarGroupHeader header)
		{
			Header = header;
		}
		#endregion

		#region Behavior
        protected override void OnMouseDown(MouseEventArgs e)
		{
			if (!Enabled || e.Button != MouseButtons.Left)
				return;

            // Forwards the press so a click on the button behaves exactly like one on the header.
            Header.HandleLeftMouseButtonDown();
		}
        #endregion

        #region Drawing
        /// <exclude/>
        protected override void OnPaintForeground(PaintEventArgs e)
        {
        }

	    /// <exclude/>
        protected override void PaintBackground(PaintEventArgs e)
		{
			PaintStandardBackground(e);

            // The button's whole appearance is painted in this background pass, because its
            // foreground override draws nothing.
            var paintManager = Header.Group.GroupedNavigationBar.PaintManager;
            paintManager.PaintGroupHeaderExpandButton(this, e.Graphics);
        }
        /// <exclude/> 
		public override Size GetPreferredSize(System.Drawing.Size proposedSize)
		{
            var paintManager = Header.Group.GroupedNavigationBar.PaintManager;
            using (var g = CreateGraphics())
            {
                // proposedSize is ignored. The PaintManager measures the button with a temporary
                // Graphics, which is disposed afterwards.
                return paintManager.MeasureGroupHeaderExpandButton(this, g);
            }
		}
        #endregion Drawing
    }
}
