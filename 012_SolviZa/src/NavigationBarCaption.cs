/*
 * Lays out and draws the caption strip of a GroupedNavigationBar. A close button sits at the right
 * edge of the display rectangle, a minimize button sits directly to its left, and the bar's text
 * is drawn in the width that remains. Each button's visibility depends on the bar's Minimized,
 * CloseButtonVisible, MinimizeButtonVisible and BehaviorMode values, and OnLayout,
 * GetPreferredSize and OnPaintForeground test the same conditions so that placement, sizing and
 * text drawing agree. The bar's PaintManager does all measuring and painting.
 */
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace SolviZa
{
    public class NavigationBarCaption : Control
    {
        #region Construction
        /// <summary>
        /// Both buttons are created in the constructor for the same owning bar. OnLayout gives a
        /// hidden button an empty rectangle instead of removing it from Controls.
        /// </summary>
        public readonly NavigationBarCaptionMinimizeButton MinimizeButton;
        
        public readonly NavigationBarCaptionCloseButton CloseButton;

        public readonly GroupedNavigationBar GroupedNavigationBar;

        public NavigationBarCaption(GroupedNavigationBar groupedNavigationBar)
        {
            GroupedNavigationBar = groupedNavigationBar;

            // Layout stays suspended while both children and the padding are set, and it is
            // resumed in a finally block. Both buttons start with empty bounds, so they take no
            // space until OnLayout places them.
            SuspendLayout();
            try
            {
                MinimizeButton = new NavigationBarCaptionMinimizeButton(GroupedNavigationBar);
                MinimizeButton.Bounds = Rectangle.Empty;
                Controls.Add(MinimizeButton);

                CloseButton = new NavigationBarCaptionCloseButton(GroupedNavigationBar);
                CloseButton.Bounds = Rectangle.Empty;
                Controls.Add(CloseButton);

                // Padding.Size is 4 by 4 here, and GetPreferredSize adds it to every non-empty
                // size it returns.
                Padding = new Padding(2);
            }
            finally
            {
                ResumeLayout();
            }
        }
		#endregion Construction

        protected internal override bool FlipContentInRtlMode
        {
            get { return true; }
        }

        #region Drawing
        /// <exclude/>
    	protected override void PaintBackground(PaintEventArgs e)
        {
            // The standard background is painted first so that the PaintManager's caption
            // background draws over it.
            PaintStandardBackground(e);

            GroupedNavigationBar.PaintManager.PaintCaptionBackground(this, e.Graphics);
        }

        /// <summary>
        /// Places the buttons from right to left. left starts at the display rectangle's right edge
        /// and moves left by the close button's width, so the minimize button lands next to it, or
        /// at the edge when the close button is hidden. Each button is centred vertically: an area
        /// 24 high and a button 16 high give top = r.Top + (24 - 16) / 2 = r.Top + 4.
        /// </summary>
        protected override void OnLayout(LayoutEventArgs levent)
        {
            var r = DisplayRectangle;
            var left = r.Right;
            if (!GroupedNavigationBar.Minimized && GroupedNavigationBar.CloseButtonVisible)
            {
                var size = CloseButton.GetPreferredSize(Size.Empty);
                var top = r.Top + (r.Height - size.Height) / 2;
                var closeButtonBoundaries = new Rectangle(left - size.Width, top, size.Width, size.Height);
                CloseButton.Bounds = closeButtonBoundaries;
                left -= size.Width;
            }
            else
            {
                CloseButton.Bounds = Rectangle.Empty;
            }

            // This test ignores Minimized, so in Outlook mode a minimized bar still shows the
            // minimize button, placed at the right edge because the close button was hidden above.
            if (ShouldBeMinimizeButtonVisible())
            {
                var size = MinimizeButton.GetPreferredSize(Size.Empty);
                var top = r.Top + (r.Height - size.Height) / 2;
                var minimizeButtonBoundaries = new Rectangle(left - size.Width, top, size.Width, size.Height);
                MinimizeButton.Bounds = minimizeButtonBoundaries;
            }
            else
            {
                MinimizeButton.Bounds = Rectangle.Empty;
            }
        }

        /// <summary>
        /// True only in Outlook behavior mode when MinimizeButtonVisible is set.
        /// </summary>
        private bool ShouldBeMinimizeButtonVisible()
        {
            return GroupedNavigationBar.BehaviorMode == GroupedNavigationBarBehaviorMode.Outlook &&
                    GroupedNavigationBar.MinimizeButtonVisible;
        }

		/// <exclude/> 
		public override Size GetPreferredSize(System.Drawing.Size proposedSize)
		{
		    // A minimized caption is as large as the minimize button plus padding, or empty when
		    // that button is hidden, and the text is not measured.
		    if (GroupedNavigationBar.Minimized)
		    {
                if (ShouldBeMinimizeButtonVisible())
                {
                    return MinimizeButton.GetPreferredSize(Size.Empty) + Padding.Size;
                }
                return Size.Empty;
		    }

            var isTextEmpty = string.IsNullOrEmpty(GroupedNavigationBar.Text);

		    // With no text and neither button visible, the caption takes no space at all.
		    if (!ShouldBeMinimizeButtonVisible() && !GroupedNavigationBar.CloseButtonVisible && isTextEmpty)
		    {
		        return Size.Empty;
		    }
		    
            // Width comes only from the text measurement, and button widths are not added. Height
            // is the tallest of the text and the visible buttons. Example: text 60x14 and a
            // minimize button 18x18 give 60x18, and adding padding gives 64x22.
            var preferred = isTextEmpty ? new Size() : MeasuredTextPreferredSize();
		    
            if (ShouldBeMinimizeButtonVisible())
            {
                var size = MinimizeButton.GetPreferredSize(Size.Empty);
                var height = size.Height;
                if (preferred.Height < height)
                {
                    preferred.Height = height;
                }
            }

            if (GroupedNavigationBar.CloseButtonVisible)
            {
                var size = CloseButton.GetPreferredSize(Size.Empty);
                var height = size.Height;
                if (preferred.Height < height)
                {
                    preferred.Height = height;
                }
            }

            return preferred + Padding.Size;
		}

        private Size MeasuredTextPreferredSize()
        {
            // A temporary Graphics is created for the measurement and disposed once the
            // PaintManager returns.
            using (var g = CreateGraphics())
            {
                return GroupedNavigationBar.PaintManager.MeasureCaptionText(this, g);
            }
        }

		/// <exclude/>
        protected override void OnPaintForeground(PaintEventArgs e)
        {
            // A minimized caption draws no text.
            if (GroupedNavigationBar.Minimized)
            {
                return;
            }

            // Adds up the current Width of the visible buttons, as set by the last layout, so the
            // text rectangle can be narrowed to keep the text out from under them.
            var buttonWidth = 0;
            if (ShouldBeMinimizeButtonVisible())
                buttonWidth += MinimizeButton.Width;

            if (GroupedNavigationBar.CloseButtonVisible)
                buttonWidth += CloseButton.Width;

            if (!string.IsNullOrEmpty(GroupedNavigationBar.Text))
            {
                var r = DisplayRectangle;
                var size = MeasuredTextPreferredSize();
                // Centres the text vertically without reducing the height: an area 22 high with
                // text measured 14 high moves the rectangle down (22 - 14) / 2 = 4.
                r.Y += (r.Height - size.Height)/2;
                r.Width -= buttonWidth;
                GroupedNavigationBar.PaintManager.PaintCaptionText(this, e.Graphics, r);
            }
        }
        #endregion Drawing
    }
}
