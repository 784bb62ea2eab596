// Stands in for the control framework's skin manager and Glyph. SkinManager hands out one
// paint-manager factory per product; the default embedded theme of the navigation bar is
// NavigationBarDefaultTheme in this folder. A Glyph is a piece of a theme drawn into a rectangle:
// a gradient fill with a border, or an image centred in the rectangle.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using forms = System.Windows.Forms;

namespace SolviZa
{
	public enum Product
	{
		NavigationBar,
	}

	public static class SkinManager
	{
		static readonly Dictionary<Product, IPaintManagerFactory> factories = new Dictionary<Product, IPaintManagerFactory>();

		/// <summary>Set by a skin editor, which loads the themes itself.</summary>
		public static bool SkinEditorMode { get; set; }

		public static bool IsThemeLoaded( Product product )
		{
			return factories.ContainsKey( product );
		}

		/// <summary>Loads the theme built into the library for the product, replacing a loaded one.</summary>
		/// <param name="repaintOpenForms">Whether the open forms are repainted with the new theme.</param>
		public static void LoadDefaultEmbeddedTheme( Product product, bool repaintOpenForms )
		{
			IPaintManagerFactory old;
			factories.TryGetValue( product, out old );
			switch( product )
			{
				case Product.NavigationBar:
					factories[ product ] = new NavigationBarDefaultThemePaintManagerFactory();
					break;
				default:
					throw new ArgumentOutOfRangeException( "product" );
			}
			IDisposable disposable = old as IDisposable;
			if( disposable != null )
				disposable.Dispose();
			if( repaintOpenForms )
			{
				foreach( forms.Form form in forms.Application.OpenForms )
					form.Refresh();
			}
		}

		/// <summary>The product's factory; the default theme is loaded when none is.</summary>
		public static T GetPaintManagerFactory<T>( Product product ) where T : class, IPaintManagerFactory
		{
			if( !IsThemeLoaded( product ) )
				LoadDefaultEmbeddedTheme( product, false );
			T factory = factories[ product ] as T;
			if( factory == null )
				throw new InvalidOperationException( "The theme loaded for " + product + " has no " + typeof( T ).Name + "." );
			return factory;
		}
	}

	public abstract class Glyph
	{
		/// <summary>The size the glyph looks right at; Render may still stretch it.</summary>
		public abstract Size DesiredSize { get; }

		public abstract void Render( forms.Control control, Graphics g, Rectangle bounds );
	}

	/// <summary>A vertical gradient (or one colour) with an optional one-pixel border on chosen sides.</summary>
	public sealed class FillGlyph : Glyph
	{
		readonly Color top, bottom, border;
		readonly forms.AnchorStyles borderSides;

		public FillGlyph( Color top, Color bottom, Color border, forms.AnchorStyles borderSides )
		{
			this.top = top;
			this.bottom = bottom;
			this.border = border;
			this.borderSides = borderSides;
		}

		public FillGlyph( Color color )
			: this( color, color, Color.Empty, forms.AnchorStyles.None )
		{
		}

		public override Size DesiredSize
		{
			get { return new Size( 2, 2 ); }
		}

		public override void Render( forms.Control control, Graphics g, Rectangle bounds )
		{
			if( bounds.Width <= 0 || bounds.Height <= 0 )
				return;
			if( !top.IsEmpty )
			{
				if( top == bottom )
				{
					using( Brush brush = new SolidBrush( top ) )
						g.FillRectangle( brush, bounds );
				}
				else
				{
					using( Brush brush = new LinearGradientBrush( new Rectangle( bounds.X, bounds.Y - 1, bounds.Width, bounds.Height + 2 ), top, bottom, LinearGradientMode.Vertical ) )
						g.FillRectangle( brush, bounds );
				}
			}
			if( border.IsEmpty || borderSides == forms.AnchorStyles.None )
				return;
			using( Pen pen = new Pen( border ) )
			{
				int right = bounds.Right - 1, lower = bounds.Bottom - 1;
				if( ( borderSides & forms.AnchorStyles.Top ) != 0 )
					g.DrawLine( pen, bounds.Left, bounds.Top, right, bounds.Top );
				if( ( borderSides & forms.AnchorStyles.Bottom ) != 0 )
					g.DrawLine( pen, bounds.Left, lower, right, lower );
				if( ( borderSides & forms.AnchorStyles.Left ) != 0 )
					g.DrawLine( pen, bounds.Left, bounds.Top, bounds.Left, lower );
				if( ( borderSides & forms.AnchorStyles.Right ) != 0 )
					g.DrawLine( pen, right, bounds.Top, right, lower );
			}
		}
	}

	/// <summary>An image drawn at its own size in the middle of the rectangle.</summary>
	public sealed class ImageGlyph : Glyph
	{
		readonly Image image;

		public ImageGlyph( Image image )
		{
			this.image = image;
		}

		public override Size DesiredSize
		{
			get { return image.Size; }
		}

		public override void Render( forms.Control control, Graphics g, Rectangle bounds )
		{
			g.DrawImage( image, new Rectangle( bounds.Left + ( bounds.Width - image.Width ) / 2, bounds.Top + ( bounds.Height - image.Height ) / 2, image.Width, image.Height ) );
		}
	}
}
