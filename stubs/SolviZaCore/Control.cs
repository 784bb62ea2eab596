// Stands in for the control framework's base control class that the part calls "Control" (with
// its screen tips, state images and native font). A plain WinForms control: every stand-in
// control is a real window painted with managed GDI+ in two steps, PaintBackground then
// OnPaintForeground.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using forms = System.Windows.Forms;

namespace SolviZa
{
	public class Control : forms.Control
	{
		bool hovered;
		ScreenTipData screenTip;
		ControlImages smallImages, largeImages;
		NativeFont nativeFont;

		public Control()
		{
			SetStyle( forms.ControlStyles.UserPaint | forms.ControlStyles.AllPaintingInWmPaint | forms.ControlStyles.OptimizedDoubleBuffer |
				forms.ControlStyles.ResizeRedraw | forms.ControlStyles.SupportsTransparentBackColor, true );
			// Framework controls show what their parent paints behind them unless given a colour.
			BackColor = Color.Transparent;
		}

		/// <summary>Whether the content is mirrored in right-to-left mode; the stand-in does not mirror.</summary>
		protected internal virtual bool FlipContentInRtlMode
		{
			get { return false; }
		}

		/// <summary>Every control of the stand-in is a real window, so it always has a handle.</summary>
		public virtual bool ShouldCreateHandle
		{
			get { return true; }
		}

		/// <summary>True in the forms designer.</summary>
		public static bool IsInDesignMode
		{
			get { return LicenseManager.UsageMode == LicenseUsageMode.Designtime; }
		}

		/// <summary>True when the control sits inside an open or closed popup window.</summary>
		public bool IsInPopup
		{
			get { return Popup.GetParentPopup( this ) != null; }
		}

		#region Empty bounds under X11

		// The part hides children by giving them empty bounds. An X11 window can't be 0 wide or
		// high, so Mono makes it 1x1 and reports that size back, once when the handle is created
		// and again on each window move. The requested empty bounds are kept instead.
		Rectangle? emptyBoundsRequested;

		protected override void SetBoundsCore( int x, int y, int width, int height, forms.BoundsSpecified specified )
		{
			emptyBoundsRequested = width <= 0 || height <= 0 ? new Rectangle( x, y, width, height ) : (Rectangle?)null;
			base.SetBoundsCore( x, y, width, height, specified );
			RestoreEmptyBounds();
		}

		void RestoreEmptyBounds()
		{
			if( emptyBoundsRequested != null && Bounds != emptyBoundsRequested.Value )
			{
				Rectangle r = emptyBoundsRequested.Value;
				UpdateBounds( r.X, r.Y, r.Width, r.Height );
			}
		}

		protected override void CreateHandle()
		{
			base.CreateHandle();
			RestoreEmptyBounds();
		}

		protected override void WndProc( ref forms.Message m )
		{
			const int WM_WINDOWPOSCHANGED = 0x47;
			if( m.Msg == WM_WINDOWPOSCHANGED && emptyBoundsRequested != null )
			{
				RestoreEmptyBounds();
				return;
			}
			base.WndProc( ref m );
			// A derived OnSizeChanged that skips the base one skips its repaint too.
			if( m.Msg == WM_WINDOWPOSCHANGED )
				Invalidate();
		}

		/// <summary>
		/// A child gets its window as soon as it is added to a control that has one, while the
		/// owner's state is still simple, rather than later in the middle of a layout pass.
		/// </summary>
		protected override void OnControlAdded( forms.ControlEventArgs e )
		{
			base.OnControlAdded( e );
			if( IsHandleCreated && e.Control is Control && !e.Control.IsHandleCreated )
				e.Control.CreateControl();
		}

		#endregion

		#region Paint manager

		/// <summary>The paint manager the control draws with, as GetPaintManager hands it out.</summary>
		[Browsable( false )]
		public IPaintManager PaintManager
		{
			get { return GetPaintManager(); }
		}

		protected virtual IPaintManager GetPaintManager()
		{
			return null;
		}

		#endregion

		#region Painting

		protected override void OnPaintBackground( forms.PaintEventArgs e )
		{
			PaintBackground( e );
		}

		protected override void OnPaint( forms.PaintEventArgs e )
		{
			OnPaintForeground( e );
			base.OnPaint( e );
			OnPaintChildren( e );
		}

		protected virtual void PaintBackground( forms.PaintEventArgs e )
		{
			PaintStandardBackground( e );
		}

		/// <summary>Fills with BackColor, over the parent's background where BackColor is not opaque.</summary>
		protected void PaintStandardBackground( forms.PaintEventArgs e )
		{
			Graphics g = e.Graphics;
			if( BackColor.A < 255 && Parent != null )
			{
				Rectangle clip = e.ClipRectangle;
				clip.Offset( Location );
				System.Drawing.Drawing2D.GraphicsState state = g.Save();
				try
				{
					g.TranslateTransform( -Left, -Top );
					forms.PaintEventArgs parentArgs = new forms.PaintEventArgs( g, clip );
					Control parent = Parent as Control;
					if( parent != null )
						parent.PaintBackground( parentArgs );
					else
						InvokePaintBackground( Parent, parentArgs );
				}
				finally
				{
					g.Restore( state );
				}
			}
			if( BackColor.A > 0 )
			{
				using( Brush brush = new SolidBrush( BackColor ) )
					g.FillRectangle( brush, ClientRectangle );
			}
		}

		protected virtual void OnPaintForeground( forms.PaintEventArgs e )
		{
		}

		/// <summary>Children are windows of their own and paint themselves; derived controls may clip or add here.</summary>
		protected virtual void OnPaintChildren( forms.PaintEventArgs e )
		{
		}

		/// <summary>Paints what is pending now instead of at the next idle time.</summary>
		protected void PassPaintMessages()
		{
			if( !IsHandleCreated )
				return;
			forms.Control top = TopLevelControl;
			if( top != null && top != this )
				top.Update();
			Update();
		}

		#endregion

		#region Hovered

		[Browsable( false )]
		public virtual bool Hovered
		{
			get { return hovered; }
		}

		protected virtual void OnHoveredChanged( EventArgs e )
		{
		}

		void SetHovered( bool value )
		{
			if( hovered == value )
				return;
			hovered = value;
			OnHoveredChanged( EventArgs.Empty );
			Invalidate();
		}

		protected override void OnMouseEnter( EventArgs e )
		{
			base.OnMouseEnter( e );
			SetHovered( true );
		}

		protected override void OnMouseLeave( EventArgs e )
		{
			base.OnMouseLeave( e );
			SetHovered( false );
		}

		protected override void OnVisibleChanged( EventArgs e )
		{
			base.OnVisibleChanged( e );
			if( !Visible )
				SetHovered( false );
		}

		#endregion

		#region Screen tip

		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public ScreenTipData ScreenTip
		{
			get
			{
				if( screenTip == null )
					screenTip = new ScreenTipData( this, true );
				return screenTip;
			}
		}

		#endregion

		#region Images

		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public ControlImages SmallImages
		{
			get
			{
				if( smallImages == null )
					smallImages = new ControlImages( this, false );
				return smallImages;
			}
		}

		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public ControlImages LargeImages
		{
			get
			{
				if( largeImages == null )
					largeImages = new ControlImages( this, true );
				return largeImages;
			}
		}

		/// <summary>The small image of the normal state.</summary>
		[DefaultValue( null )]
		public Image DefaultSmallImage
		{
			get { return SmallImages.GetImage( ControlImages.NormalState ); }
			set { SmallImages.SetImage( ControlImages.NormalState, value ); }
		}

		/// <summary>The large image of the normal state.</summary>
		[DefaultValue( null )]
		public Image DefaultLargeImage
		{
			get { return LargeImages.GetImage( ControlImages.NormalState ); }
			set { LargeImages.SetImage( ControlImages.NormalState, value ); }
		}

		/// <summary>The small image for the current state; a disabled control shows it greyed.</summary>
		public Image GetSmallImage()
		{
			return smallImages == null ? null : smallImages.GetCurrentImage();
		}

		public Image GetLargeImage()
		{
			return largeImages == null ? null : largeImages.GetCurrentImage();
		}

		protected virtual void OnSmallImagesChanged( ControlImagesChangedEventArgs e )
		{
			Invalidate();
		}

		protected virtual void OnLargeImagesChanged( ControlImagesChangedEventArgs e )
		{
			Invalidate();
		}

		internal void RaiseImagesChanged( bool large, ControlImagesChangedEventArgs e )
		{
			if( large )
				OnLargeImagesChanged( e );
			else
				OnSmallImagesChanged( e );
		}

		#endregion

		#region Native font

		/// <summary>The control's Font wrapped for GdiUtilities; rebuilt when Font changes.</summary>
		[Browsable( false )]
		public NativeFont NativeFont
		{
			get
			{
				Font font = Font;
				if( nativeFont == null || nativeFont.Font != font )
				{
					if( nativeFont != null )
						nativeFont.Dispose();
					nativeFont = new NativeFont( font );
				}
				return nativeFont;
			}
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing && nativeFont != null )
			{
				nativeFont.Dispose();
				nativeFont = null;
			}
			base.Dispose( disposing );
		}

		#endregion

		#region Static helpers

		public static Rectangle DeflateRectangle( Rectangle rectangle, forms.Padding padding )
		{
			rectangle.X += padding.Left;
			rectangle.Y += padding.Top;
			rectangle.Width -= padding.Horizontal;
			rectangle.Height -= padding.Vertical;
			return rectangle;
		}

		/// <summary>True when child lies anywhere below parent in the control tree.</summary>
		public static bool IsChild( forms.Control parent, forms.Control child )
		{
			if( parent == null || child == null )
				return false;
			for( forms.Control c = child.Parent; c != null; c = c.Parent )
			{
				if( c == parent )
					return true;
			}
			return false;
		}

		/// <summary>The innermost visible control of this process under a point in screen coordinates.</summary>
		public static forms.Control FromPoint( Point screenPoint )
		{
			foreach( forms.Form form in forms.Application.OpenForms )
			{
				if( !form.Visible || !form.Bounds.Contains( screenPoint ) )
					continue;
				forms.Control result = form;
				while( true )
				{
					forms.Control child = result.GetChildAtPoint( result.PointToClient( screenPoint ), forms.GetChildAtPointSkip.Invisible );
					if( child == null )
						return result;
					result = child;
				}
			}
			return null;
		}

		#endregion
	}

	/// <summary>
	/// Text of a screen tip. A tip bound to its owner shows as the owner's hover tool tip.
	/// </summary>
	public class ScreenTipData
	{
		static forms.ToolTip sharedToolTip;
		readonly forms.Control owner;
		readonly bool bindToOwner;
		string text;

		public ScreenTipData( forms.Control owner, bool bindToOwner )
		{
			this.owner = owner;
			this.bindToOwner = bindToOwner;
		}

		public forms.Control Owner
		{
			get { return owner; }
		}

		public string Text
		{
			get { return text; }
			set
			{
				text = value;
				if( !bindToOwner || owner == null )
					return;
				if( sharedToolTip == null )
					sharedToolTip = new forms.ToolTip();
				sharedToolTip.SetToolTip( owner, value );
			}
		}
	}

	/// <summary>Images of a control by state; state 0 is the normal state.</summary>
	public class ControlImages
	{
		internal const forms.ButtonState NormalState = forms.ButtonState.Normal;
		readonly Control owner;
		readonly bool large;
		readonly Dictionary<int, Image> images = new Dictionary<int, Image>();
		Image disabledSource, disabledImage;

		internal ControlImages( Control owner, bool large )
		{
			this.owner = owner;
			this.large = large;
		}

		public void SetImage( Enum state, Image image )
		{
			int key = Convert.ToInt32( state );
			Image old;
			images.TryGetValue( key, out old );
			if( old == image )
				return;
			if( image == null )
				images.Remove( key );
			else
				images[ key ] = image;
			owner.RaiseImagesChanged( large, new ControlImagesChangedEventArgs( state ) );
		}

		public Image GetImage( Enum state )
		{
			Image image;
			images.TryGetValue( Convert.ToInt32( state ), out image );
			return image;
		}

		internal Image GetCurrentImage()
		{
			Image normal = GetImage( NormalState );
			if( normal == null || owner.Enabled )
				return normal;
			if( disabledSource != normal )
			{
				Bitmap grey = new Bitmap( normal.Width, normal.Height );
				using( Graphics g = Graphics.FromImage( grey ) )
					forms.ControlPaint.DrawImageDisabled( g, normal, 0, 0, Color.Transparent );
				disabledSource = normal;
				disabledImage = grey;
			}
			return disabledImage;
		}
	}

	public class ControlImagesChangedEventArgs : EventArgs
	{
		public readonly Enum State;

		public ControlImagesChangedEventArgs( Enum state )
		{
			State = state;
		}
	}

	/// <summary>Clips a Graphics to a rectangle until disposed, then restores the previous clip.</summary>
	public sealed class GraphicsAndDcClipHelper : IDisposable
	{
		readonly Graphics graphics;
		readonly Region oldClip;

		public GraphicsAndDcClipHelper( forms.Control control, Graphics graphics, Rectangle clipRectangle, bool intersect )
		{
			this.graphics = graphics;
			oldClip = graphics.Clip;
			if( intersect )
				graphics.IntersectClip( clipRectangle );
			else
				graphics.SetClip( clipRectangle );
		}

		void IDisposable.Dispose()
		{
			graphics.Clip = oldClip;
			oldClip.Dispose();
		}
	}
}
