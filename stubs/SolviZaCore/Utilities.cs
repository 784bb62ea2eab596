// Stands in for the control framework's helpers: NativeFont, GdiUtilities, GraphicsUtilities,
// LayoutUtils, ContentScale, WinApi, InputSpy, DesignableComponent and the paint-manager marker
// interfaces. Everything is managed: a "native font handle" is a GCHandle to a System.Drawing.Font,
// text goes through TextRenderer, and WinApi answers from the WinForms control tree.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Reflection;
using System.Runtime.InteropServices;
using forms = System.Windows.Forms;

namespace SolviZa
{
	/// <summary>Marker for the objects that draw a control.</summary>
	public interface IPaintManager
	{
	}

	/// <summary>Marker for a theme's source of paint managers.</summary>
	public interface IPaintManagerFactory
	{
	}

	/// <summary>Base of the non-visual parts that the designer can select.</summary>
	public class DesignableComponent : Component
	{
	}

	/// <summary>A font with a handle that GdiUtilities accepts; the handle lives until Dispose.</summary>
	public sealed class NativeFont : IDisposable
	{
		readonly Font font;
		GCHandle handle;

		public NativeFont( Font font )
		{
			if( font == null )
				throw new ArgumentNullException( "font" );
			this.font = font;
			handle = GCHandle.Alloc( font );
		}

		public Font Font
		{
			get { return font; }
		}

		public IntPtr FontHandle
		{
			get
			{
				if( !handle.IsAllocated )
					throw new ObjectDisposedException( "NativeFont" );
				return GCHandle.ToIntPtr( handle );
			}
		}

		internal static Font FromHandle( IntPtr fontHandle )
		{
			return (Font)GCHandle.FromIntPtr( fontHandle ).Target;
		}

		public void Dispose()
		{
			if( handle.IsAllocated )
				handle.Free();
		}
	}

	/// <summary>Text format flags; the values are those of the classic DrawText flags.</summary>
	[Flags]
	public enum FormatFlags
	{
		Left = 0x0,
		HorizontalCenter = 0x1,
		VerticalCenter = 0x4,
		EndEllipsis = 0x8000,
	}

	public static class GdiUtilities
	{
		static forms.TextFormatFlags ToTextFormat( int flags )
		{
			forms.TextFormatFlags result = (forms.TextFormatFlags)flags | forms.TextFormatFlags.NoPadding;
			// Vertical centring applies to a single line only, as with DrawText.
			if( ( flags & (int)FormatFlags.VerticalCenter ) != 0 )
				result |= forms.TextFormatFlags.SingleLine;
			return result;
		}

		/// <summary>Size of the text; an empty bounds rectangle means no width limit.</summary>
		public static Size MeasureText( Rectangle bounds, IntPtr fontHandle, FormatFlags flags, string text )
		{
			return MeasureText( bounds, fontHandle, (int)flags, text );
		}

		public static Size MeasureText( Rectangle bounds, IntPtr fontHandle, int flags, string text )
		{
			if( string.IsNullOrEmpty( text ) )
				return Size.Empty;
			Font font = NativeFont.FromHandle( fontHandle );
			Size proposed = bounds.IsEmpty ? new Size( int.MaxValue, int.MaxValue ) : bounds.Size;
			// The ellipsis only applies when drawing; measuring reports the whole text.
			return forms.TextRenderer.MeasureText( text, font, proposed, ToTextFormat( flags & ~(int)FormatFlags.EndEllipsis ) );
		}

		public static void DrawText( forms.Control control, Graphics g, Rectangle bounds, IntPtr fontHandle, Color color, FormatFlags flags, string text )
		{
			DrawText( control, g, bounds, fontHandle, color, (int)flags, text );
		}

		public static void DrawText( forms.Control control, Graphics g, Rectangle bounds, IntPtr fontHandle, Color color, int flags, string text )
		{
			if( string.IsNullOrEmpty( text ) || bounds.Width <= 0 || bounds.Height <= 0 )
				return;
			forms.TextFormatFlags format = ToTextFormat( flags );
			if( control != null && control.RightToLeft == forms.RightToLeft.Yes )
				format |= forms.TextFormatFlags.RightToLeft;
			forms.TextRenderer.DrawText( g, text, NativeFont.FromHandle( fontHandle ), bounds, color, format );
		}

		/// <summary>Draws text turned a quarter clockwise, centred in the rectangle.</summary>
		public static void DrawVerticalText( forms.Control control, Graphics g, Font font, Color color, string text, Rectangle bounds )
		{
			if( string.IsNullOrEmpty( text ) )
				return;
			GraphicsState state = g.Save();
			try
			{
				g.TranslateTransform( bounds.Left + bounds.Width / 2f, bounds.Top + bounds.Height / 2f );
				g.RotateTransform( 90 );
				using( StringFormat format = new StringFormat( StringFormatFlags.NoWrap ) )
				using( Brush brush = new SolidBrush( color ) )
				{
					format.Alignment = StringAlignment.Center;
					format.LineAlignment = StringAlignment.Center;
					format.Trimming = StringTrimming.EllipsisCharacter;
					// After the turn, the rectangle's height is the room along the text.
					RectangleF r = new RectangleF( -bounds.Height / 2f, -bounds.Width / 2f, bounds.Height, bounds.Width );
					g.DrawString( text, font, brush, r, format );
				}
			}
			finally
			{
				g.Restore( state );
			}
		}
	}

	public static class GraphicsUtilities
	{
		/// <summary>The dashed frame that marks a component selected in the designer.</summary>
		public static void DrawDesignerSelectionMark( forms.Control control, Graphics g )
		{
			Rectangle r = control.ClientRectangle;
			r.Width -= 1;
			r.Height -= 1;
			using( Pen pen = new Pen( SystemColors.Highlight ) )
			{
				pen.DashStyle = DashStyle.Dash;
				g.DrawRectangle( pen, r );
			}
		}
	}

	public static class LayoutUtils
	{
		const int OutOfScreenCoordinate = -20000;

		/// <summary>The same size, placed where no screen shows it.</summary>
		public static Rectangle MoveRectangleOutOfScreen( Rectangle rectangle )
		{
			return new Rectangle( new Point( OutOfScreenCoordinate, OutOfScreenCoordinate ), rectangle.Size );
		}

		static readonly FieldInfo monoVisibleField = typeof( forms.Control ).GetField( "is_visible", BindingFlags.Instance | BindingFlags.NonPublic );
		static readonly MethodInfo getStateMethod = typeof( forms.Control ).GetMethod( "GetState", BindingFlags.Instance | BindingFlags.NonPublic, null, new[] { typeof( int ) }, null );

		/// <summary>
		/// The control's own Visible setting. Control.Visible also answers false while a parent is
		/// hidden, which is the wrong answer when measuring a popup or a container before it shows.
		/// </summary>
		internal static bool IsVisibleSelf( forms.Control control )
		{
			if( monoVisibleField != null )
				return (bool)monoVisibleField.GetValue( control );
			if( getStateMethod != null )
				return (bool)getStateMethod.Invoke( control, new object[] { 0x2 } );
			return control.Visible;
		}
	}

	public static class ContentScale
	{
		static float? factor;

		/// <summary>Scales an image size from 96 dpi to the screen's dpi.</summary>
		public static Size ScaleImageSize( Size size )
		{
			if( factor == null )
			{
				try
				{
					using( Graphics g = Graphics.FromHwnd( IntPtr.Zero ) )
						factor = g.DpiY / 96f;
				}
				catch( Exception )
				{
					factor = 1f;
				}
			}
			if( factor.Value == 1f )
				return size;
			return new Size( (int)Math.Round( size.Width * factor.Value ), (int)Math.Round( size.Height * factor.Value ) );
		}
	}

	/// <summary>The two window queries the part makes, answered from the WinForms control tree.</summary>
	public static class WinApi
	{
		/// <summary>Nonzero when child is a descendant window of parent.</summary>
		public static int IsChild( IntPtr parent, IntPtr child )
		{
			forms.Control p = forms.Control.FromHandle( parent );
			forms.Control c = forms.Control.FromChildHandle( child );
			return Control.IsChild( p, c ) ? 1 : 0;
		}

		/// <summary>Handle of the control that has the keyboard focus in this process, or zero.</summary>
		public static IntPtr GetFocus()
		{
			foreach( forms.Form form in forms.Application.OpenForms )
			{
				if( !form.ContainsFocus )
					continue;
				forms.Control c = form;
				while( c is forms.ContainerControl && ( (forms.ContainerControl)c ).ActiveControl != null )
					c = ( (forms.ContainerControl)c ).ActiveControl;
				return c.Handle;
			}
			return IntPtr.Zero;
		}
	}

	public interface IInputSpyListener
	{
	}

	public interface IInputSpyKeyboardListener : IInputSpyListener
	{
	}

	public interface IInputSpyMouseListener : IInputSpyListener
	{
	}

	public class InputSpyMouseEventArgs : forms.MouseEventArgs
	{
		public InputSpyMouseEventArgs( forms.MouseButtons button, int clicks, int x, int y, int delta )
			: base( button, clicks, x, y, delta )
		{
		}
	}

	/// <summary>
	/// Keeps the listeners registered for process-wide input. The stand-in installs no system-wide
	/// hook: input reaches the controls through their own WinForms events.
	/// </summary>
	public static class InputSpy
	{
		static readonly List<IInputSpyListener> listeners = new List<IInputSpyListener>();

		public static void RegisterListener( IInputSpyListener listener )
		{
			if( listener == null )
				throw new ArgumentNullException( "listener" );
			if( !listeners.Contains( listener ) )
				listeners.Add( listener );
		}
	}
}
