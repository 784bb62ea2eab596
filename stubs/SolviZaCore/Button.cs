// Stands in for the control framework's Button, ToggleButton, DropDown and Separator: plain
// controls that draw their small image and text with GDI+. A DropDown opens its Popup on a left
// mouse press and closes it on the next one.
using System;
using System.ComponentModel;
using System.Drawing;
using forms = System.Windows.Forms;

namespace SolviZa
{
	public enum DropDownState
	{
		Normal,
	}

	public enum PopupPlacementMode
	{
		/// <summary>Below the owner, left edges aligned.</summary>
		BelowToRight,
		/// <summary>Below the owner, right edges aligned.</summary>
		BelowToLeft,
	}

	public enum HidePopupMode
	{
		/// <summary>A click on a command inside the popup closes it.</summary>
		Always,
		/// <summary>Only a click outside the popup, or on the owner, closes it.</summary>
		Never,
	}

	[ToolboxItem( false )]
	public class Button : Control
	{
		const int ImageTextSpacing = 4;
		bool mouseDown;

		public Button()
		{
			Padding = new forms.Padding( 4, 3, 4, 3 );
		}

		protected bool IsMouseDown
		{
			get { return mouseDown; }
		}

		protected override void OnMouseDown( forms.MouseEventArgs e )
		{
			base.OnMouseDown( e );
			if( Enabled && e.Button == forms.MouseButtons.Left )
			{
				mouseDown = true;
				Invalidate();
			}
		}

		protected override void OnMouseUp( forms.MouseEventArgs e )
		{
			base.OnMouseUp( e );
			if( mouseDown )
			{
				mouseDown = false;
				Invalidate();
			}
		}

		public override Size GetPreferredSize( Size proposedSize )
		{
			Image image = GetSmallImage();
			Size text = string.IsNullOrEmpty( Text ) ? Size.Empty : forms.TextRenderer.MeasureText( Text, Font, Size.Empty, forms.TextFormatFlags.NoPadding | forms.TextFormatFlags.SingleLine );
			int imageWidth = Math.Max( 16, image == null ? 0 : image.Width );
			int height = Math.Max( text.Height, image == null ? 16 : image.Height );
			return new Size( imageWidth + ImageTextSpacing + text.Width, height ) + Padding.Size;
		}

		protected override void PaintBackground( forms.PaintEventArgs e )
		{
			PaintStandardBackground( e );
			if( Enabled && ( Hovered || mouseDown ) )
				PaintHighlight( e.Graphics, mouseDown ? Color.FromArgb( 251, 200, 120 ) : Color.FromArgb( 255, 231, 162 ) );
		}

		protected void PaintHighlight( Graphics g, Color color )
		{
			Rectangle r = ClientRectangle;
			using( Brush brush = new SolidBrush( color ) )
				g.FillRectangle( brush, r );
			using( Pen pen = new Pen( Color.FromArgb( 194, 150, 60 ) ) )
				g.DrawRectangle( pen, r.X, r.Y, r.Width - 1, r.Height - 1 );
		}

		protected override void OnPaintForeground( forms.PaintEventArgs e )
		{
			Rectangle r = DeflateRectangle( ClientRectangle, Padding );
			Image image = GetSmallImage();
			int imageWidth = Math.Max( 16, image == null ? 0 : image.Width );
			if( image != null )
				e.Graphics.DrawImage( image, new Rectangle( r.Left, r.Top + ( r.Height - image.Height ) / 2, image.Width, image.Height ) );
			r.X += imageWidth + ImageTextSpacing;
			r.Width -= imageWidth + ImageTextSpacing;
			forms.TextRenderer.DrawText( e.Graphics, Text, Font, r, Enabled ? ForeColor : SystemColors.GrayText,
				forms.TextFormatFlags.NoPadding | forms.TextFormatFlags.SingleLine | forms.TextFormatFlags.VerticalCenter | forms.TextFormatFlags.EndEllipsis );
		}
	}

	/// <summary>A button with a pressed (checked) state that derived classes may bind to other state.</summary>
	[ToolboxItem( false )]
	public class ToggleButton : Button
	{
		bool pressed;

		[DefaultValue( false )]
		public virtual bool Pressed
		{
			get { return pressed; }
			set
			{
				if( pressed == value )
					return;
				pressed = value;
				Invalidate();
			}
		}

		/// <summary>Repaints after the state the button mirrors has changed elsewhere.</summary>
		public void UpdateState()
		{
			Invalidate();
		}

		protected override void PaintBackground( forms.PaintEventArgs e )
		{
			base.PaintBackground( e );
			if( Pressed && !( Hovered || IsMouseDown ) )
				PaintHighlight( e.Graphics, Color.FromArgb( 255, 213, 140 ) );
		}
	}

	[ToolboxItem( false )]
	public class DropDown : Button
	{
		const int ArrowWidth = 7;
		Popup popup;

		public DropDown()
		{
			HidePopupOnClickMode = HidePopupMode.Always;
		}

		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public Popup Popup
		{
			get { return popup; }
			set
			{
				if( popup == value )
					return;
				if( popup != null )
				{
					popup.Hide();
					popup.VisibleChanged -= Popup_VisibleChanged;
					popup.OwnerDropDown = null;
				}
				popup = value;
				if( popup != null )
				{
					popup.OwnerDropDown = this;
					popup.VisibleChanged += Popup_VisibleChanged;
				}
			}
		}

		void Popup_VisibleChanged( object sender, EventArgs e )
		{
			Invalidate();
		}

		[DefaultValue( PopupPlacementMode.BelowToRight )]
		public PopupPlacementMode PopupPlacementMode { get; set; }

		[DefaultValue( HidePopupMode.Always )]
		public HidePopupMode HidePopupOnClickMode { get; set; }

		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool IsPopupOpen
		{
			get { return popup != null && popup.Visible; }
			set
			{
				if( popup == null || value == IsPopupOpen )
					return;
				if( value )
					popup.ShowFor( this );
				else
					popup.Hide();
				Invalidate();
			}
		}

		protected override void OnMouseDown( forms.MouseEventArgs e )
		{
			base.OnMouseDown( e );
			if( Enabled && e.Button == forms.MouseButtons.Left )
				IsPopupOpen = !IsPopupOpen;
		}

		public override Size GetPreferredSize( Size proposedSize )
		{
			Size size = base.GetPreferredSize( proposedSize );
			size.Width += ArrowWidth + 4;
			return size;
		}

		protected override void PaintBackground( forms.PaintEventArgs e )
		{
			base.PaintBackground( e );
			if( IsPopupOpen && !Hovered )
				PaintHighlight( e.Graphics, Color.FromArgb( 255, 213, 140 ) );
		}

		protected override void OnPaintForeground( forms.PaintEventArgs e )
		{
			base.OnPaintForeground( e );
			// The arrow points to the side where a drop-down inside a menu opens its submenu.
			Rectangle r = DeflateRectangle( ClientRectangle, Padding );
			int x = r.Right - ArrowWidth, y = r.Top + r.Height / 2;
			Point[] arrow = IsInPopup
				? new[] { new Point( x + 2, y - 4 ), new Point( x + 6, y ), new Point( x + 2, y + 4 ) }
				: new[] { new Point( x, y - 2 ), new Point( x + ArrowWidth, y - 2 ), new Point( x + ArrowWidth / 2, y + 2 ) };
			using( Brush brush = new SolidBrush( Enabled ? ForeColor : SystemColors.GrayText ) )
				e.Graphics.FillPolygon( brush, arrow );
		}
	}

	/// <summary>A horizontal line between the entries of a popup menu.</summary>
	[ToolboxItem( false )]
	public class Separator : Control
	{
		public override Size GetPreferredSize( Size proposedSize )
		{
			return new Size( 0, 5 );
		}

		protected override void OnPaintForeground( forms.PaintEventArgs e )
		{
			int y = Height / 2;
			using( Pen pen = new Pen( SystemColors.ControlDark ) )
				e.Graphics.DrawLine( pen, 2, y, Width - 3, y );
		}
	}
}
