/*
 * Office 2007 style layer. Most backgrounds are drawn by rendering a Glyph, supplied by an
 * abstract property, over the control's client rectangle. Private selectors choose the normal,
 * hovered, pressed or pressed-hovered glyph from the control's state, so a concrete theme only
 * supplies glyphs, colors and images. The class also fixes this theme's metrics: the paddings, a
 * splitter height of 8, a border of 1 on each side, an upper border line of 1 and a resizer width
 * of 5. It also lays out the group header: the expand button is pinned to the right inside
 * GroupHeaderPadding, and the foreground reserves the button's width before drawing the image and
 * title from left to right.
 */
namespace SolviZa
{
	using System.Drawing;
	using System.Windows.Forms;

	public abstract class GroupedNavigationBarPaintManagerOffice2007ThemeBase : GroupedNavigationBarPaintManagerBase
	{
		protected abstract Glyph OutlookIconBarBackgroundGlyph { get; }
		public override void PaintOutlookIconBarBackground(NavigationBarOutlookIconBar control, Graphics g)
		{
			OutlookIconBarBackgroundGlyph.Render(control, g, control.ClientRectangle);
		}

		/// <summary>
		/// Icon bar padding: 1 left, 0 top, 1 right and 1 bottom.
		/// </summary>
		public override Padding GetOutlookIconBarPadding(NavigationBarOutlookIconBar control)
		{
			return new Padding(1, 0, 1, 1);
		}

		/// <summary>
		/// Large header images get a smaller padding (2) than small ones (4) on each side.
		/// </summary>
		public override Padding GetOutlookIconBarHeaderButtonPadding(NavigationBarOutlookIconBar control)
		{
			if (control.UseLargeGroupHeaderImage)
			{
				return new Padding(2);
			}
			else
			{
				return new Padding(4);
			}
		}

		protected abstract Glyph GroupHeaderBackgroundNormalGlyph { get; }
		protected abstract Glyph GroupHeaderBackgroundHoveredGlyph { get; }
		protected abstract Glyph GroupHeaderBackgroundPressedGlyph { get; }
		protected abstract Glyph GroupHeaderBackgroundPressedHoveredGlyph { get; }

		protected abstract Glyph OutlookGroupHeaderBackgroundNormalGlyph { get; }
		protected abstract Glyph OutlookGroupHeaderBackgroundHoveredGlyph { get; }
		protected abstract Glyph OutlookGroupHeaderBackgroundPressedGlyph { get; }
		protected abstract Glyph OutlookGroupHeaderBackgroundPressedHoveredGlyph { get; }

		/// <summary>
		/// Outlook mode uses the Outlook glyph set, and every other mode uses the plain set. Within
		/// either set, "pressed" follows IsHeaderPressed and "hovered" follows the header.
		/// </summary>
		private Glyph GetGroupHeaderBackgroundGlyph(NavigationBarGroupHeader control)
		{
			if (control.Group.GroupedNavigationBar.BehaviorMode == GroupedNavigationBarBehaviorMode.Outlook)
			{
				if (IsHeaderPressed(control.Group))
				{
					if (control.Hovered)
					{
						return OutlookGroupHeaderBackgroundPressedHoveredGlyph;
					}
					else
					{
						return OutlookGroupHeaderBackgroundPressedGlyph;
					}
				}
				else
				{
					if (control.Hovered)
					{
						return OutlookGroupHeaderBackgroundHoveredGlyph;
					}
					else
					{
						return OutlookGroupHeaderBackgroundNormalGlyph;
					}
				}
			}
			else
			{
				// IsHeaderPressed is false in Normal mode, so there this branch yields only the
				// hovered or normal glyph.
				if (IsHeaderPressed(control.Group))
				{
					if (control.Hovered)
					{
						return GroupHeaderBackgroundPressedHoveredGlyph;
					}
					else
					{
						return GroupHeaderBackgroundPressedGlyph;
					}
				}
				else
				{
					if (control.Hovered)
					{
						return GroupHeaderBackgroundHoveredGlyph;
					}
					else
					{
						return GroupHeaderBackgroundNormalGlyph;
					}
				}
			}
		}

		public override void PaintGroupHeaderBackground(NavigationBarGroupHeader header, Graphics g)
		{
			GetGroupHeaderBackgroundGlyph(header).Render(header, g, header.ClientRectangle);
		}
		
		public override void PaintGroupHeaderExpandButton(NavigationBarGroupHeaderExpandButton button, Graphics g)
		{
			// Overload resolution selects the expand-button selector below, which looks only at
			// whether the group is expanded, not at hover.
			Glyph glyph = GetGroupHeaderBackgroundGlyph(button);
			glyph.Render(button, g, button.ClientRectangle);
		}

		protected abstract Glyph GroupHeaderExpandButtonCollapsedGlyph { get; }
		protected abstract Glyph GroupHeaderExpandButtonExpandedGlyph { get; }

		private Glyph GetGroupHeaderBackgroundGlyph(NavigationBarGroupHeaderExpandButton control)
		{
			if (!control.Header.Group.Expanded)
			{
				return GroupHeaderExpandButtonCollapsedGlyph;
			}
			else
			{
				return GroupHeaderExpandButtonExpandedGlyph;
			}
		}

		/// <summary>
		/// 3 on each side, which adds 6 by 6 to the measured button.
		/// </summary>
		protected virtual Padding GetGroupHeaderExpandButtonPadding(NavigationBarGroupHeaderExpandButton button)
		{
			return new Padding(3);
		}

		/// <summary>
		/// Pins the button to the right edge, inside the header's right padding, and centers it
		/// vertically. Example: a 200x24 header and a 14x14 button give bounds of (183, 5, 14, 14).
		/// </summary>
		public override void LayoutGroupHeaderExpandButton(NavigationBarGroupHeader header,
		  NavigationBarGroupHeaderExpandButton button)
		{

			if (!header.Group.GroupedNavigationBar.NeedToDisplayExpandButton(header.Group))
			{
				// A hidden button gets empty bounds, so its width becomes 0.
				button.Bounds = Rectangle.Empty;
				return;
			}
			Size preferedSize = button.PreferredSize;

			Rectangle r = new Rectangle(new Point(header.Width - GroupHeaderPadding.Right - preferedSize.Width,
			   (header.Height - preferedSize.Height) / 2), preferedSize);


			button.Bounds = r;
		}

		protected abstract Color GroupHeaderTextColor { get; }

		/// <summary>
		/// Works in the header's client rectangle minus GroupHeaderPadding. It first reserves the
		/// button's width plus spacing at the right, then draws the image on the left and moves
		/// past it, then draws the title in what remains. Example: 200x24 gives (5,3,192,18); a
		/// 14-wide button leaves a width of 174; a 16-wide image moves X to 25 and leaves a width
		/// of 154.
		/// </summary>
		public override void PaintGroupHeaderForeground(NavigationBarGroupHeader header, Graphics g)
		{
			Rectangle r = header.ClientRectangle;
			Padding padding = GroupHeaderPadding;
			r.X += padding.Left;
			r.Width -= padding.Horizontal;
			r.Y += padding.Top;
			r.Height -= padding.Vertical;

			// The spacing is reserved even when the button is hidden, in which case only 4 pixels
			// are taken.
			int width = header.ExpandButton.Width + GroupHeaderElementsSpacing;
			r.Width -= width;
			Image img = GetGroupHeaderImage(header.Group);
			if (img != null)
			{
				Size s = img.Size;
				g.DrawImage(img, new Rectangle(new Point(r.X, r.Y + (r.Height - s.Height)/2), s));
				width = s.Width + GroupHeaderElementsSpacing;
				r.X += width;
				r.Width -= width;
			}

			if (!string.IsNullOrEmpty(header.Group.Title))
			{
				Size textSize = GetGroupHeaderTitleTextSize(header.Group);
				r.Y += (r.Height - textSize.Height)/2;
				GroupedNavigationBar groupedNavigationBar = header.Group.GroupedNavigationBar;
				// The title is drawn left-aligned, or centered when CenterGroupHeadersText is set.
				// A title that is too long ends in an ellipsis.
				GdiUtilities.DrawText(header, g, r, groupedNavigationBar.GroupHeaderNativeFont.FontHandle,
				  GroupHeaderTextColor,
				  FormatFlags.EndEllipsis | FormatFlags.VerticalCenter |
				  (groupedNavigationBar.CenterGroupHeadersText ? FormatFlags.HorizontalCenter : FormatFlags.Left),
				  header.Group.Title);
			}
		}

		/// <summary>
		/// The size is the expanded or collapsed glyph's desired size plus a padding of 6 by 6. If
		/// the two glyphs differ in size, the measured size changes when the group is expanded or
		/// collapsed.
		/// </summary>
		public override Size MeasureGroupHeaderExpandButton(NavigationBarGroupHeaderExpandButton button, Graphics g)
		{
			Glyph glyph = GetGroupHeaderBackgroundGlyph(button);
			return glyph.DesiredSize + GetGroupHeaderExpandButtonPadding(button).Size;
		}

		protected abstract Glyph OutlookHeadersSplitterBackgroundGlyph { get; }
		protected abstract Glyph OutlookHeadersSplitterGripperGlyph { get; }

		/// <summary>
		/// The background fills the whole splitter, and the gripper is drawn at its desired size,
		/// centered on both axes.
		/// </summary>
		public override void PaintOutlookHeadersSplitter(NavigationBarOutlookHeadersSplitter control, Graphics g)
		{
			Rectangle r = control.ClientRectangle;
			OutlookHeadersSplitterBackgroundGlyph.Render(control, g, r);

			Glyph gripperGlyph = OutlookHeadersSplitterGripperGlyph;
			Size s = gripperGlyph.DesiredSize;
			gripperGlyph.Render(control, g,
			  new Rectangle(new Point(r.Left + (r.Width - s.Width)/2, r.Top + (r.Height - s.Height)/2), s));
		}

		protected abstract Glyph CaptionBackgroundGlyph { get; }

		public override void PaintCaptionBackground(NavigationBarCaption control, Graphics g)
		{
			CaptionBackgroundGlyph.Render(control, g, control.ClientRectangle);
		}

		/// <summary>
		/// The splitter is 8 pixels high and the upper border line is 1 pixel.
		/// </summary>
		public override int MeasureOutlookHeadersSplitterHeight(GroupedNavigationBar control)
		{
			return 8;
		}

		public override int MeasureGroupHeaderUpperBorderLineHeight(GroupedNavigationBar control)
		{
			return 1;
		}

		protected abstract Glyph OutlookIconBarHeaderButtonBackgroundNormalGlyph { get; }
		protected abstract Glyph OutlookIconBarHeaderButtonBackgroundHoveredGlyph { get; }
		protected abstract Glyph OutlookIconBarHeaderButtonBackgroundPressedGlyph { get; }
		protected abstract Glyph OutlookIconBarHeaderButtonBackgroundPressedHoveredGlyph { get; }

		/// <summary>
		/// Uses the same pressed rule as group headers, so a button is pressed only when its group
		/// is expanded and the bar is not in Normal mode.
		/// </summary>
		private Glyph GetOutlookIconBarHeaderButtonBackgroundGlyph(NavigationBarOutlookIconBarHeaderButton control)
		{
			if (IsHeaderPressed(control.Group))
			{
				if (control.Hovered)
				{
					return OutlookIconBarHeaderButtonBackgroundPressedHoveredGlyph;
				}
				else
				{
					return OutlookIconBarHeaderButtonBackgroundPressedGlyph;
				}
			}
			else
			{
				if (control.Hovered)
				{
					return OutlookIconBarHeaderButtonBackgroundHoveredGlyph;
				}
				else
				{
					return OutlookIconBarHeaderButtonBackgroundNormalGlyph;
				}
			}
		}

		public override void PaintOutlookIconBarHeaderButtonBackground(NavigationBarOutlookIconBarHeaderButton control,
		  Graphics g)
		{
			GetOutlookIconBarHeaderButtonBackgroundGlyph(control).Render(control, g, control.ClientRectangle);
		}

		protected abstract Glyph NavigationBarBackgroundGlyph { get; }

		public override void PaintNavigationBarBackground(GroupedNavigationBar control, Graphics g)
		{
			NavigationBarBackgroundGlyph.Render(control, g, control.ClientRectangle);
		}

		/// <summary>
		/// A 1-pixel border on every side.
		/// </summary>
		public override Padding GetNavigationBarBorderSize(GroupedNavigationBar control, Graphics g)
		{
			return new Padding(1);
		}

		protected abstract Glyph OutlookIconBarDropDownBackgroundNormalGlyph { get; }
		protected abstract Glyph OutlookIconBarDropDownBackgroundHoveredGlyph { get; }
		protected abstract Glyph OutlookIconBarDropDownBackgroundPressedGlyph { get; }

		/// <summary>
		/// An open popup always shows the pressed glyph, whatever the hover state. Otherwise the
		/// hover state decides.
		/// </summary>
		private Glyph GetOutlookIconBarDropDownBackgroundGlyph(NavigationBarOutlookIconBarDropDown control)
		{
			if (control.IsPopupOpen)
			{
				return OutlookIconBarDropDownBackgroundPressedGlyph;
			}
			else
			{
				if (control.Hovered)
				{
					return OutlookIconBarDropDownBackgroundHoveredGlyph;
				}
				else
				{
					return OutlookIconBarDropDownBackgroundNormalGlyph;
				}
			}
		}

		public override void PaintNavigationBarOutlookIconBarDropDownBackground(NavigationBarOutlookIconBarDropDown control,
		  Graphics g)
		{
			GetOutlookIconBarDropDownBackgroundGlyph(control).Render(control, g, control.ClientRectangle);
		}

		protected abstract Glyph NavigationBarOutlookIconBarDropDownForegroundGlyph { get; }

		public override void PaintNavigationBarOutlookIconBarDropDownForeground(NavigationBarOutlookIconBarDropDown control,
		  Graphics g)
		{
			NavigationBarOutlookIconBarDropDownForegroundGlyph.Render(control, g, control.ClientRectangle);
		}

		/// <summary>
		/// Padding of 5 to the left and right and 6 at the top and bottom. Example: a 10x10
		/// foreground glyph measures as 20x22.
		/// </summary>
		public virtual Padding GetOutlookIconBarDropDownPadding(NavigationBarOutlookIconBarDropDown control)
		{
			return new Padding(5, 6, 5, 6);
		}

		public override Size MeasureNavigationBarOutlookIconBarDropDown(NavigationBarOutlookIconBarDropDown control,
		  Graphics g)
		{
			return NavigationBarOutlookIconBarDropDownForegroundGlyph.DesiredSize +
			  GetOutlookIconBarDropDownPadding(control).Size;
		}

		protected abstract Glyph MinimizeButtonBackgroundNormalGlyph { get; }
		protected abstract Glyph MinimizeButtonBackgroundHoveredGlyph { get; }

		/// <summary>
		/// The minimize and close buttons have only a normal and a hovered glyph, with no pressed
		/// state.
		/// </summary>
		private Glyph GetMinimizeButtonBackgroundGlyph(NavigationBarCaptionMinimizeButton control)
		{
			if (control.Hovered)
			{
				return MinimizeButtonBackgroundHoveredGlyph;
			}
			else
			{
				return MinimizeButtonBackgroundNormalGlyph;
			}
		}

		public override void PaintNavigationBarMinimizeButtonBackground(NavigationBarCaptionMinimizeButton control,
		  Graphics g)
		{
			GetMinimizeButtonBackgroundGlyph(control).Render(control, g, control.ClientRectangle);
		}

		protected abstract Glyph CloseButtonBackgroundNormalGlyph { get; }
		protected abstract Glyph CloseButtonBackgroundHoveredGlyph { get; }

		private Glyph GetCloseButtonBackgroundGlyph(NavigationBarCaptionCloseButton control)
		{
			if (control.Hovered)
			{
				return CloseButtonBackgroundHoveredGlyph;
			}
			else
			{
				return CloseButtonBackgroundNormalGlyph;
			}
		}

		public override void PaintNavigationBarCloseButtonBackground(NavigationBarCaptionCloseButton control, Graphics g)
		{
			GetCloseButtonBackgroundGlyph(control).Render(control, g, control.ClientRectangle);
		}

		protected abstract Glyph MinimizedContentDropDownBackgroundNormalGlyph { get; }
		protected abstract Glyph MinimizedContentDropDownBackgroundHoveredGlyph { get; }
		protected abstract Glyph MinimizedContentDropDownBackgroundPressedGlyph { get; }

		/// <summary>
		/// Same rule as the icon bar drop-down: an open popup shows the pressed glyph first, then
		/// the hover state decides.
		/// </summary>
		private Glyph GetMinimizedContentDropDownBackgroundGlyph(NavigationBarOutlookMinimizedContentDropDown control)
		{
			if (control.IsPopupOpen)
			{
				return MinimizedContentDropDownBackgroundPressedGlyph;
			}
			else
			{
				if (control.Hovered)
				{
					return MinimizedContentDropDownBackgroundHoveredGlyph;
				}
				else
				{
					return MinimizedContentDropDownBackgroundNormalGlyph;
				}
			}
		}

		public override void
		  PaintNavigationBarMinimizedContentDropDownBackground(
		  NavigationBarOutlookMinimizedContentDropDown control, Graphics g)
		{
			GetMinimizedContentDropDownBackgroundGlyph(control).Render(control, g, control.ClientRectangle);
		}

		protected abstract Glyph MinimizedContentPopupChildControlBackgroundGlyph { get; }

		public override void
		  PaintNavigationBarMinimizedContentPopupChildControlBackground(
		  NavigationBarOutlookMinimizedContentPopupChildControl control, Graphics g)
		{
			MinimizedContentPopupChildControlBackgroundGlyph.Render(control, g, control.ClientRectangle);
		}

		/// <summary>
		/// Padding of 5 on the left, top and bottom, with none on the right.
		/// </summary>
		public override Padding GetNavigationBarMinimizedContentPopupChildControlPadding(
		  NavigationBarOutlookMinimizedContentPopupChildControl control, Graphics g)
		{
			return new Padding(5, 5, 0, 5);
		}

		protected abstract Glyph MinimizedContentPopupHResizerBackgroundGlyph { get; }

		public override void
		  PaintNavigationBarMinimizedContentPopupHResizerBackground(
		  NavigationBarOutlookMinimizedContentPopupHResizer control, Graphics g)
		{
			MinimizedContentPopupHResizerBackgroundGlyph.Render(control, g, control.ClientRectangle);
		}

		/// <summary>
		/// The resizer is a fixed 5 pixels wide.
		/// </summary>
		public override int MeasureNavigationBarMinimizedContentPopupHResizerWidth(
		  NavigationBarOutlookMinimizedContentPopupHResizer control, Graphics g)
		{
			return 5;
		}

		protected abstract Glyph GroupHeaderUpperBorderLineGlyph { get; }

		public override void PaintGroupHeaderUpperBorderLine(NavigationBarGroupHeaderUpperBorderLine control, Graphics g)
		{
			GroupHeaderUpperBorderLineGlyph.Render(control, g, control.ClientRectangle);
		}
	}
}
