// Stands in for the navigation bar's embedded theme: the paint-manager factory that SkinManager
// hands out, and the concrete paint managers for the bar and for the items container. The
// colours are a plain blue Office-like set and the images are small placeholders drawn here.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using forms = System.Windows.Forms;

namespace SolviZa
{
	public sealed class NavigationBarDefaultThemePaintManagerFactory : INavigationBarPaintManagerFactory
	{
		readonly GroupedNavigationBarDefaultThemePaintManager barPaintManager = new GroupedNavigationBarDefaultThemePaintManager();
		readonly NavigationBarGroupItemsContainerDefaultThemePaintManager itemsPaintManager = new NavigationBarGroupItemsContainerDefaultThemePaintManager();

		public IGroupedNavigationBarPaintManager GroupedNavigationBarPaintManager
		{
			get { return barPaintManager; }
		}

		public INavigationBarGroupItemsContainerPaintManager NavigationBarGroupItemsContainerPaintManager
		{
			get { return itemsPaintManager; }
		}

		public void Dispose()
		{
			barPaintManager.Dispose();
			itemsPaintManager.Dispose();
		}
	}

	/// <summary>Colours and placeholder images shared by the theme's paint managers.</summary>
	static class DefaultThemeColors
	{
		public static readonly Color Border = Color.FromArgb( 101, 147, 207 );
		public static readonly Color Text = Color.FromArgb( 21, 66, 139 );
		public static readonly Color LightBlue = Color.FromArgb( 227, 239, 255 );
		public static readonly Color MidBlue = Color.FromArgb( 175, 210, 255 );
		public static readonly Color HoverTop = Color.FromArgb( 255, 252, 220 );
		public static readonly Color HoverBottom = Color.FromArgb( 255, 215, 140 );
		public static readonly Color PressedTop = Color.FromArgb( 255, 215, 140 );
		public static readonly Color PressedBottom = Color.FromArgb( 254, 180, 86 );
		public static readonly Color PressedHoverTop = Color.FromArgb( 254, 200, 110 );
		public static readonly Color PressedHoverBottom = Color.FromArgb( 252, 150, 60 );

		public static FillGlyph Gradient( Color top, Color bottom, forms.AnchorStyles borderSides )
		{
			return new FillGlyph( top, bottom, Border, borderSides );
		}

		/// <summary>A transparent bitmap with a filled polygon in the text colour.</summary>
		public static Bitmap Shape( int width, int height, params Point[] points )
		{
			Bitmap bitmap = new Bitmap( width, height );
			using( Graphics g = Graphics.FromImage( bitmap ) )
			using( Brush brush = new SolidBrush( Text ) )
			{
				g.SmoothingMode = SmoothingMode.AntiAlias;
				g.FillPolygon( brush, points );
			}
			return bitmap;
		}
	}

	public sealed class GroupedNavigationBarDefaultThemePaintManager : GroupedNavigationBarPaintManagerOffice2007ThemeBase
	{
		const forms.AnchorStyles AllSides = forms.AnchorStyles.Top | forms.AnchorStyles.Bottom | forms.AnchorStyles.Left | forms.AnchorStyles.Right;
		const forms.AnchorStyles TopSide = forms.AnchorStyles.Top;

		readonly Glyph headerNormal = DefaultThemeColors.Gradient( DefaultThemeColors.LightBlue, DefaultThemeColors.MidBlue, forms.AnchorStyles.Bottom );
		readonly Glyph headerHovered = DefaultThemeColors.Gradient( DefaultThemeColors.HoverTop, DefaultThemeColors.HoverBottom, forms.AnchorStyles.Bottom );
		readonly Glyph headerPressed = DefaultThemeColors.Gradient( DefaultThemeColors.PressedTop, DefaultThemeColors.PressedBottom, forms.AnchorStyles.Bottom );
		readonly Glyph headerPressedHovered = DefaultThemeColors.Gradient( DefaultThemeColors.PressedHoverTop, DefaultThemeColors.PressedHoverBottom, forms.AnchorStyles.Bottom );
		readonly Glyph outlookNormal = DefaultThemeColors.Gradient( DefaultThemeColors.LightBlue, DefaultThemeColors.MidBlue, TopSide );
		readonly Glyph outlookHovered = DefaultThemeColors.Gradient( DefaultThemeColors.HoverTop, DefaultThemeColors.HoverBottom, TopSide );
		readonly Glyph outlookPressed = DefaultThemeColors.Gradient( DefaultThemeColors.PressedTop, DefaultThemeColors.PressedBottom, TopSide );
		readonly Glyph outlookPressedHovered = DefaultThemeColors.Gradient( DefaultThemeColors.PressedHoverTop, DefaultThemeColors.PressedHoverBottom, TopSide );
		readonly Glyph iconButtonNormal = new FillGlyph( Color.Empty );
		readonly Glyph iconButtonHovered = new FillGlyph( DefaultThemeColors.HoverTop, DefaultThemeColors.HoverBottom, Color.Empty, forms.AnchorStyles.None );
		readonly Glyph iconButtonPressed = new FillGlyph( DefaultThemeColors.PressedTop, DefaultThemeColors.PressedBottom, Color.Empty, forms.AnchorStyles.None );
		readonly Glyph iconButtonPressedHovered = new FillGlyph( DefaultThemeColors.PressedHoverTop, DefaultThemeColors.PressedHoverBottom, Color.Empty, forms.AnchorStyles.None );
		readonly Glyph iconBarBackground = DefaultThemeColors.Gradient( DefaultThemeColors.LightBlue, DefaultThemeColors.MidBlue, TopSide );
		readonly Glyph caption = DefaultThemeColors.Gradient( Color.FromArgb( 191, 219, 255 ), Color.FromArgb( 147, 190, 245 ), forms.AnchorStyles.Bottom );
		readonly Glyph splitter = DefaultThemeColors.Gradient( Color.FromArgb( 200, 224, 255 ), DefaultThemeColors.MidBlue, TopSide );
		readonly Glyph background = new FillGlyph( Color.White, Color.White, DefaultThemeColors.Border, AllSides );
		readonly Glyph line = new FillGlyph( DefaultThemeColors.Border );
		readonly Glyph buttonNormal = new FillGlyph( Color.Empty );
		readonly Glyph buttonHovered = new FillGlyph( DefaultThemeColors.HoverTop, DefaultThemeColors.HoverBottom, DefaultThemeColors.Border, AllSides );
		readonly Glyph stripNormal = DefaultThemeColors.Gradient( DefaultThemeColors.LightBlue, DefaultThemeColors.MidBlue, forms.AnchorStyles.None );
		readonly Glyph popupBackground = new FillGlyph( Color.White, Color.White, DefaultThemeColors.Border, AllSides );
		readonly Glyph resizer = new FillGlyph( DefaultThemeColors.MidBlue, DefaultThemeColors.MidBlue, DefaultThemeColors.Border, forms.AnchorStyles.Left );
		readonly Glyph chevronDown = new ImageGlyph( DefaultThemeColors.Shape( 9, 9, new Point( 0, 2 ), new Point( 9, 2 ), new Point( 4, 7 ) ) );
		readonly Glyph chevronUp = new ImageGlyph( DefaultThemeColors.Shape( 9, 9, new Point( 0, 7 ), new Point( 9, 7 ), new Point( 4, 2 ) ) );
		readonly Glyph dropDownArrow = new ImageGlyph( DefaultThemeColors.Shape( 7, 8, new Point( 0, 0 ), new Point( 3, 3 ), new Point( 0, 6 ), new Point( 4, 6 ), new Point( 7, 3 ), new Point( 4, 0 ) ) );
		readonly Glyph gripper = new ImageGlyph( Gripper() );
		readonly Image minimizeLeft = DefaultThemeColors.Shape( 10, 10, new Point( 6, 1 ), new Point( 1, 5 ), new Point( 6, 9 ) );
		readonly Image minimizeRight = DefaultThemeColors.Shape( 10, 10, new Point( 3, 1 ), new Point( 8, 5 ), new Point( 3, 9 ) );
		readonly Image close = Cross();

		static Bitmap Gripper()
		{
			Bitmap bitmap = new Bitmap( 21, 3 );
			using( Graphics g = Graphics.FromImage( bitmap ) )
			{
				for( int x = 0; x < 21; x += 4 )
					g.FillRectangle( new SolidBrush( DefaultThemeColors.Text ), x, 0, 2, 2 );
			}
			return bitmap;
		}

		static Bitmap Cross()
		{
			Bitmap bitmap = new Bitmap( 10, 10 );
			using( Graphics g = Graphics.FromImage( bitmap ) )
			using( Pen pen = new Pen( DefaultThemeColors.Text, 2 ) )
			{
				g.DrawLine( pen, 1, 1, 8, 8 );
				g.DrawLine( pen, 8, 1, 1, 8 );
			}
			return bitmap;
		}

		protected override Glyph OutlookIconBarBackgroundGlyph { get { return iconBarBackground; } }
		protected override Glyph GroupHeaderBackgroundNormalGlyph { get { return headerNormal; } }
		protected override Glyph GroupHeaderBackgroundHoveredGlyph { get { return headerHovered; } }
		protected override Glyph GroupHeaderBackgroundPressedGlyph { get { return headerPressed; } }
		protected override Glyph GroupHeaderBackgroundPressedHoveredGlyph { get { return headerPressedHovered; } }
		protected override Glyph OutlookGroupHeaderBackgroundNormalGlyph { get { return outlookNormal; } }
		protected override Glyph OutlookGroupHeaderBackgroundHoveredGlyph { get { return outlookHovered; } }
		protected override Glyph OutlookGroupHeaderBackgroundPressedGlyph { get { return outlookPressed; } }
		protected override Glyph OutlookGroupHeaderBackgroundPressedHoveredGlyph { get { return outlookPressedHovered; } }
		protected override Glyph GroupHeaderExpandButtonCollapsedGlyph { get { return chevronDown; } }
		protected override Glyph GroupHeaderExpandButtonExpandedGlyph { get { return chevronUp; } }
		protected override Glyph OutlookHeadersSplitterBackgroundGlyph { get { return splitter; } }
		protected override Glyph OutlookHeadersSplitterGripperGlyph { get { return gripper; } }
		protected override Glyph CaptionBackgroundGlyph { get { return caption; } }
		protected override Glyph OutlookIconBarHeaderButtonBackgroundNormalGlyph { get { return iconButtonNormal; } }
		protected override Glyph OutlookIconBarHeaderButtonBackgroundHoveredGlyph { get { return iconButtonHovered; } }
		protected override Glyph OutlookIconBarHeaderButtonBackgroundPressedGlyph { get { return iconButtonPressed; } }
		protected override Glyph OutlookIconBarHeaderButtonBackgroundPressedHoveredGlyph { get { return iconButtonPressedHovered; } }
		protected override Glyph NavigationBarBackgroundGlyph { get { return background; } }
		protected override Glyph OutlookIconBarDropDownBackgroundNormalGlyph { get { return iconButtonNormal; } }
		protected override Glyph OutlookIconBarDropDownBackgroundHoveredGlyph { get { return iconButtonHovered; } }
		protected override Glyph OutlookIconBarDropDownBackgroundPressedGlyph { get { return iconButtonPressed; } }
		protected override Glyph NavigationBarOutlookIconBarDropDownForegroundGlyph { get { return dropDownArrow; } }
		protected override Glyph MinimizeButtonBackgroundNormalGlyph { get { return buttonNormal; } }
		protected override Glyph MinimizeButtonBackgroundHoveredGlyph { get { return buttonHovered; } }
		protected override Glyph CloseButtonBackgroundNormalGlyph { get { return buttonNormal; } }
		protected override Glyph CloseButtonBackgroundHoveredGlyph { get { return buttonHovered; } }
		protected override Glyph MinimizedContentDropDownBackgroundNormalGlyph { get { return stripNormal; } }
		protected override Glyph MinimizedContentDropDownBackgroundHoveredGlyph { get { return iconButtonHovered; } }
		protected override Glyph MinimizedContentDropDownBackgroundPressedGlyph { get { return iconButtonPressed; } }
		protected override Glyph MinimizedContentPopupChildControlBackgroundGlyph { get { return popupBackground; } }
		protected override Glyph MinimizedContentPopupHResizerBackgroundGlyph { get { return resizer; } }
		protected override Glyph GroupHeaderUpperBorderLineGlyph { get { return line; } }

		protected override Color GroupHeaderTextColor { get { return DefaultThemeColors.Text; } }
		protected override Color CaptionTextColor { get { return DefaultThemeColors.Text; } }
		protected override Color CaptionMinimizedContentDropDownTextColor { get { return DefaultThemeColors.Text; } }

		protected override Image MinimizeButtonLeftImage { get { return minimizeLeft; } }
		protected override Image MinimizeButtonRightImage { get { return minimizeRight; } }
		protected override forms.Padding MinimizeButtonPadding { get { return new forms.Padding( 3 ); } }
		protected override Image CloseButtonImage { get { return close; } }
		protected override forms.Padding CloseButtonPadding { get { return new forms.Padding( 3 ); } }
	}

	public sealed class NavigationBarGroupItemsContainerDefaultThemePaintManager : NavigationBarGroupItemsContainerPaintManagerOffice2007ThemeBase
	{
		readonly Glyph container = new FillGlyph( Color.White );
		readonly Glyph normal = new FillGlyph( Color.Empty );
		readonly Glyph hovered = new FillGlyph( DefaultThemeColors.HoverTop, DefaultThemeColors.HoverBottom, Color.FromArgb( 219, 206, 153 ), forms.AnchorStyles.Top | forms.AnchorStyles.Bottom | forms.AnchorStyles.Left | forms.AnchorStyles.Right );
		readonly Glyph selected = new FillGlyph( DefaultThemeColors.PressedTop, DefaultThemeColors.PressedBottom, Color.FromArgb( 194, 150, 60 ), forms.AnchorStyles.Top | forms.AnchorStyles.Bottom | forms.AnchorStyles.Left | forms.AnchorStyles.Right );
		readonly Glyph selectedHovered = new FillGlyph( DefaultThemeColors.PressedHoverTop, DefaultThemeColors.PressedHoverBottom, Color.FromArgb( 194, 150, 60 ), forms.AnchorStyles.Top | forms.AnchorStyles.Bottom | forms.AnchorStyles.Left | forms.AnchorStyles.Right );

		protected override Glyph ContainerBackgroundGlyph { get { return container; } }
		protected override Glyph ItemNormalBackgroundGlyph { get { return normal; } }
		protected override Glyph ItemHoveredBackgroundGlyph { get { return hovered; } }
		protected override Glyph ItemSelectedBackgroundGlyph { get { return selected; } }
		protected override Glyph ItemSelectedHoveredBackgroundGlyph { get { return selectedHovered; } }

		protected override Color ItemNormalTextColor { get { return Color.Black; } }
		protected override Color ItemSelectedTextColor { get { return Color.Black; } }
		protected override Color ItemHoveredTextColor { get { return DefaultThemeColors.Text; } }
		protected override Color ItemDisabledTextColor { get { return SystemColors.GrayText; } }
	}
}
