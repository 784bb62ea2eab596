/*
 * Abstract base for the grouped navigation bar's paint managers. It holds the measuring and
 * drawing that need no theme: the group header size built from its image, expand button and title;
 * the minimized header; caption text; the minimize and close button images; and the vertical title
 * of the minimized bar. Backgrounds, colors, images and most paddings are left to derived classes
 * as abstract members. Derived painters reuse the padding and spacing members defined here.
 * Dispose does nothing.
 */
namespace SolviZa
{
	using System;
	using System.Drawing;
	using System.Windows.Forms;

	public abstract class
	  GroupedNavigationBarPaintManagerBase : IPaintManager, IGroupedNavigationBarPaintManager, IDisposable
	{
		/// <summary>
		/// A header counts as pressed only when its group is expanded and the bar is not in Normal
		/// mode. In Normal mode this is always false.
		/// </summary>
		public static bool IsHeaderPressed(NavigationBarGroup group)
		{
			return group.Expanded &&
			  group.GroupedNavigationBar.BehaviorMode != GroupedNavigationBarBehaviorMode.Normal;
		}

		/// <summary>
		/// Left 5 and top, right and bottom 3 each, so MeasureGroupHeader adds 8 to the width and 6
		/// to the height.
		/// </summary>
		protected virtual Padding GroupHeaderPadding
		{
			get { return new Padding(5, 3, 3, 3); }
		}

		/// <summary>
		/// Pixels added after each header element that is present: the image, the expand button and
		/// the title.
		/// </summary>
		protected const int GroupHeaderElementsSpacing = 4;

		/// <summary>
		/// Adds 4 by 4 to a minimized header.
		/// </summary>
		protected virtual Padding GroupHeaderMinimizedPadding
		{
			get { return new Padding(2); }
		}

		/// <summary>
		/// Chooses the header image from the bar's GroupHeaderImageMode. Any mode not handled by
		/// the switch throws an ApplicationException.
		/// </summary>
		protected virtual Image GetGroupHeaderImage(NavigationBarGroup g)
		{
			switch (g.GroupedNavigationBar.GroupHeaderImageMode)
			{
				case GroupedNavigationBarGroupHeaderImageMode.DontDisplayImages:
					// Even when images are turned off, a minimized bar still shows the small
					// image.
					return g.GroupedNavigationBar.Minimized ? g.SmallImage : null;
				case GroupedNavigationBarGroupHeaderImageMode.LargeImages:
					return g.LargeImage;
				case GroupedNavigationBarGroupHeaderImageMode.SmallImages:
					return g.SmallImage;
				default:
					throw new ApplicationException();
			}
		}

		/// <summary>
		/// The width is the sum of each element that is present plus 4 spacing for each; the height
		/// is the tallest element; the padding is added at the end. Example: a scaled image of
		/// 16x16, a button of 12x12 and a title of 60x14 give a width of 20+16+64=100 and a height
		/// of 16, which the padding turns into 108x22.
		/// </summary>
		public virtual Size MeasureGroupHeader(NavigationBarGroupHeader item)
		{
			Size s = Size.Empty;
			Image img = GetGroupHeaderImage(item.Group);
			if (img != null)
			{
				// The first element sets the size directly, because s still starts empty.
				s = ContentScale.ScaleImageSize(img.Size);
				s.Width += GroupHeaderElementsSpacing;
			}

			if (item.Group.GroupedNavigationBar.NeedToDisplayExpandButton(item.Group))
			{
				// The button's preferred size, asked for with no size limit.
				Size ss = ((Control)(item.ExpandButton)).GetPreferredSize(Size.Empty);

				if (ss.Height > s.Height)
				{
					s.Height = ss.Height;
				}

				s.Width += ss.Width + GroupHeaderElementsSpacing;
			}

			// A null or empty title adds neither width nor spacing.
			if (!string.IsNullOrEmpty(item.Group.Title))
			{
				Size textSize = GetGroupHeaderTitleTextSize(item.Group);

				if (textSize.Height > s.Height)
				{
					s.Height = textSize.Height;
				}

				s.Width += textSize.Width + GroupHeaderElementsSpacing;
			}


			return s + GroupHeaderPadding.Size;
		}

		/// <summary>
		/// A minimized header measures only its image plus 2 pixels on each side. Example: a scaled
		/// image of 16x16 gives 20x20; with no image the result is 4x4.
		/// </summary>
		public virtual Size MeasureGroupHeaderMinimized(NavigationBarGroupHeader item)
		{
			Size s = Size.Empty;
			Image img = GetGroupHeaderImage(item.Group);
			if (img != null)
			{
				s = ContentScale.ScaleImageSize(img.Size);
			}

			return s + GroupHeaderMinimizedPadding.Size;
		}


		/// <summary>
		/// Measured through GDI with the bar's GroupHeaderNativeFont handle and an empty bounding
		/// rectangle.
		/// </summary>
		protected virtual Size GetGroupHeaderTitleTextSize(NavigationBarGroup group)
		{
			return GdiUtilities.MeasureText(Rectangle.Empty,
			  group.GroupedNavigationBar.GroupHeaderNativeFont.FontHandle,
			  FormatFlags.VerticalCenter, group.Title);
		}

		/// <summary>
		/// Draws only the image, at its unscaled size, centered in the client area. Example: a
		/// header 24 wide with a 16-wide image puts the image at an offset of 4. An image larger
		/// than the header gives a negative offset.
		/// </summary>
		public virtual void PaintGroupHeaderForegroundMinimized(NavigationBarGroupHeader header, Graphics g)
		{
			Image img = GetGroupHeaderImage(header.Group);
			if (img != null)
			{
				Rectangle r = header.ClientRectangle;
				Size s = img.Size;
				g.DrawImage(img, new Rectangle(new Point(r.X + (r.Width - s.Width)/2,
				  r.Y + (r.Height - s.Height)/2), s));
			}
		}

		public abstract void PaintGroupHeaderBackground(NavigationBarGroupHeader header, Graphics g);
		public abstract void PaintGroupHeaderForeground(NavigationBarGroupHeader header, Graphics g);

		public abstract int MeasureGroupHeaderUpperBorderLineHeight(GroupedNavigationBar control);
		public abstract void PaintGroupHeaderUpperBorderLine(NavigationBarGroupHeaderUpperBorderLine control, Graphics g);
		public abstract void PaintGroupHeaderExpandButton(NavigationBarGroupHeaderExpandButton button, Graphics g);
		public abstract void LayoutGroupHeaderExpandButton(NavigationBarGroupHeader header, NavigationBarGroupHeaderExpandButton button);
		public abstract Size MeasureGroupHeaderExpandButton(NavigationBarGroupHeaderExpandButton button, Graphics g);
		public abstract void PaintOutlookIconBarHeaderButtonBackground(NavigationBarOutlookIconBarHeaderButton control, Graphics g);

		public abstract void PaintNavigationBarBackground(GroupedNavigationBar control, Graphics g);
		public abstract Padding GetNavigationBarBorderSize(GroupedNavigationBar control, Graphics g);
		/// <summary>
		/// Does nothing by default, so themes paint on top only if they override it.
		/// </summary>
		public virtual void PaintNavigationBarForeground(GroupedNavigationBar control, Graphics g)
		{ }

		public abstract int MeasureOutlookHeadersSplitterHeight(GroupedNavigationBar control);
		public abstract void PaintOutlookHeadersSplitter(NavigationBarOutlookHeadersSplitter control, Graphics g);

		public abstract void PaintCaptionBackground(NavigationBarCaption control, Graphics g);

		/// <summary>
		/// Draws the bar's Text in CaptionTextColor and cuts it with an ellipsis when it does not
		/// fit the given rectangle.
		/// </summary>
		public virtual void PaintCaptionText(NavigationBarCaption control, Graphics g, Rectangle textRectangle)
		{
			GdiUtilities.DrawText(control, g, textRectangle, control.GroupedNavigationBar.CaptionNativeFont.FontHandle,
				CaptionTextColor, FormatFlags.EndEllipsis, control.GroupedNavigationBar.Text);
		}

		/// <summary>
		/// Measures the full caption text in the caption font, with no width limit.
		/// </summary>
		public Size MeasureCaptionText(NavigationBarCaption control, Graphics g)
		{
			return GdiUtilities.MeasureText(Rectangle.Empty, control.GroupedNavigationBar.CaptionNativeFont.FontHandle,
				FormatFlags.EndEllipsis, control.GroupedNavigationBar.Text);
		}

		protected abstract Color CaptionTextColor { get; }

		public abstract void PaintOutlookIconBarBackground(NavigationBarOutlookIconBar control, Graphics g);

		public abstract Padding GetOutlookIconBarPadding(NavigationBarOutlookIconBar control);
		public abstract Padding GetOutlookIconBarHeaderButtonPadding(NavigationBarOutlookIconBar control);

		public abstract void
		  PaintNavigationBarOutlookIconBarDropDownBackground(NavigationBarOutlookIconBarDropDown control, Graphics g);

		public abstract void
		  PaintNavigationBarOutlookIconBarDropDownForeground(NavigationBarOutlookIconBarDropDown control, Graphics g);

		public abstract Size
		  MeasureNavigationBarOutlookIconBarDropDown(NavigationBarOutlookIconBarDropDown control, Graphics g);

		public abstract void
		  PaintNavigationBarMinimizeButtonBackground(NavigationBarCaptionMinimizeButton control, Graphics g);


		/// <summary>
		/// The arrow points opposite ways in the two states. With the direction set to Left, a
		/// normal bar gets the left image and a minimized bar gets the right image.
		/// </summary>
		private Image GetMinimizeButtonImage(NavigationBarCaptionMinimizeButton control)
		{
			GroupedNavigationBar groupedNavigationBar = control.GroupedNavigationBar;
			bool isLeft = groupedNavigationBar.MinimizeButtonDirection == NavigationBarCaptionMinimizeButtonDirection.Left;
			if (groupedNavigationBar.Minimized)
				isLeft = !isLeft;
			if (isLeft)
				return MinimizeButtonLeftImage;
			else
				return MinimizeButtonRightImage;
		}

		protected abstract Image MinimizeButtonLeftImage { get; }
		protected abstract Image MinimizeButtonRightImage { get; }
		protected abstract Padding MinimizeButtonPadding { get; }

		public virtual void
		  PaintNavigationBarMinimizeButtonForeground(NavigationBarCaptionMinimizeButton control, Graphics g)
		{
			Image img = GetMinimizeButtonImage(control);
			Padding padding = MinimizeButtonPadding;
			g.DrawImage(img, new Rectangle(new Point(padding.Top, padding.Left), img.Size));
		}

		public virtual Size MeasureNavigationBarMinimizeButton(NavigationBarCaptionMinimizeButton control, Graphics g)
		{
			Image img = GetMinimizeButtonImage(control);
			// The button measures as its image plus the padding. Example: a 16x16 image with a
			// padding of 3 on each side gives 22x22.
			return img.Size + MinimizeButtonPadding.Size;
		}

		public abstract void
		  PaintNavigationBarCloseButtonBackground(NavigationBarCaptionCloseButton control, Graphics g);

		protected abstract Image CloseButtonImage { get; }
		protected abstract Padding CloseButtonPadding { get; }

		public virtual void
		  PaintNavigationBarCloseButtonForeground(NavigationBarCaptionCloseButton control, Graphics g)
		{
			Image img = CloseButtonImage;
			Padding padding = CloseButtonPadding;
			g.DrawImage(img, new Rectangle(new Point(padding.Top, padding.Left), img.Size));
		}

		public virtual Size MeasureNavigationBarCloseButton(NavigationBarCaptionCloseButton control, Graphics g)
		{
			// Close button size: the image size plus the padding, sized the same way as the
			// minimize button.
			return CloseButtonImage.Size + CloseButtonPadding.Size;
		}

		public abstract void
		  PaintNavigationBarMinimizedContentDropDownBackground(NavigationBarOutlookMinimizedContentDropDown control,
															   Graphics g);

		/// <summary>
		/// Draws the vertical title in a strip exactly as wide as the measured text, centered
		/// horizontally in the display rectangle.
		/// </summary>
		public virtual void
		  PaintNavigationBarMinimizedContentDropDownForeground(NavigationBarOutlookMinimizedContentDropDown control,
															   Graphics g)
		{
			int controlWidth = MeasureNavigationBarMinimizedContentDropDownWidth(control, g);
			GroupedNavigationBar nb = control.GroupedNavigationBar;

			Rectangle r = control.DisplayRectangle;
			r.X += (r.Width - controlWidth)/2;
			// This sets the width to controlWidth. Example: a display width of 30 and a text width
			// of 14 move X by 8 and leave a width of 14.
			r.Width -= r.Width - controlWidth;

			GdiUtilities.DrawVerticalText(control, g, nb.MinimizedTitleFont,
				CaptionMinimizedContentDropDownTextColor, nb.GetMinimizedTitleText(), r);
		}

		protected abstract Color CaptionMinimizedContentDropDownTextColor { get; }

		/// <summary>
		/// Measures the title as a single vertical line. The width is rounded up to whole pixels,
		/// so 13.2 becomes 14.
		/// </summary>
		public virtual int MeasureNavigationBarMinimizedContentDropDownWidth(
		  NavigationBarOutlookMinimizedContentDropDown control, Graphics g)
		{
			GroupedNavigationBar navigationBar = control.GroupedNavigationBar;
			StringFormat sf = new StringFormat();
			// NoWrap keeps the title on one line, and MeasureTrailingSpaces counts any trailing
			// spaces in the width.
			sf.FormatFlags = StringFormatFlags.DirectionVertical | StringFormatFlags.DisplayFormatControl |
							 StringFormatFlags.MeasureTrailingSpaces | StringFormatFlags.NoWrap;
			SizeF s = g.MeasureString(navigationBar.GetMinimizedTitleText(), navigationBar.MinimizedTitleFont,
				new PointF(), sf);

			return Convert.ToInt32(Math.Ceiling(s.Width));
		}

		public abstract void
		  PaintNavigationBarMinimizedContentPopupChildControlBackground(NavigationBarOutlookMinimizedContentPopupChildControl
																		  control, Graphics g);

		public abstract Padding
		  GetNavigationBarMinimizedContentPopupChildControlPadding(
		  NavigationBarOutlookMinimizedContentPopupChildControl control, Graphics g);

		public abstract void
		  PaintNavigationBarMinimizedContentPopupHResizerBackground(NavigationBarOutlookMinimizedContentPopupHResizer
																	  control, Graphics g);

		public abstract int MeasureNavigationBarMinimizedContentPopupHResizerWidth(
		  NavigationBarOutlookMinimizedContentPopupHResizer control, Graphics g);

		/// <summary>
		/// Has no resources to release; the empty body satisfies IDisposable.
		/// </summary>
		public void Dispose()
		{
		}
	}
}
