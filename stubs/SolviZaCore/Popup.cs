// Stands in for the control framework's popup windows: Popup, PopupMenu and ScreenTipPopup. A
// popup is a borderless top-most form that holds one child control and sizes itself to the
// child's preferred size. Open popups close on a mouse press outside them (a message filter of
// this process, no system-wide hook); a popup menu also closes when one of its commands is clicked.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using forms = System.Windows.Forms;

namespace SolviZa
{
	public enum SizeToContentMode
	{
		/// <summary>The popup keeps the size it opened with.</summary>
		None,
		/// <summary>The popup follows its child's preferred size whenever the child lays out again.</summary>
		WidthOrHeightChanged,
	}

	[ToolboxItem( false )]
	public class Popup : forms.Form
	{
		static readonly List<Popup> openPopups = new List<Popup>();
		static ClickOutsideFilter filter;

		forms.Control child;
		bool resizing;

		public Popup()
		{
			FormBorderStyle = forms.FormBorderStyle.None;
			ShowInTaskbar = false;
			StartPosition = forms.FormStartPosition.Manual;
			TopMost = true;
			BackColor = SystemColors.Window;
			MinimumSize = new Size( 1, 1 );
		}

		protected override bool ShowWithoutActivation
		{
			get { return true; }
		}

		/// <summary>A pop-up tool window that never takes the focus, like a tool tip.</summary>
		protected override forms.CreateParams CreateParams
		{
			get
			{
				const int WS_POPUP = unchecked( (int)0x80000000 ), WS_CLIPSIBLINGS = 0x04000000, WS_CLIPCHILDREN = 0x02000000;
				const int WS_EX_TOPMOST = 0x8, WS_EX_TOOLWINDOW = 0x80, WS_EX_NOACTIVATE = 0x08000000;
				forms.CreateParams cp = base.CreateParams;
				cp.Style = WS_POPUP | WS_CLIPSIBLINGS | WS_CLIPCHILDREN;
				cp.ExStyle |= WS_EX_TOPMOST | WS_EX_TOOLWINDOW | WS_EX_NOACTIVATE;
				return cp;
			}
		}

		/// <summary>The drop-down this popup opens from, if any.</summary>
		[Browsable( false )]
		public DropDown OwnerDropDown { get; internal set; }

		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public forms.Control Child
		{
			get { return child; }
			set
			{
				if( child == value )
					return;
				if( child != null )
				{
					child.Layout -= Child_Layout;
					Controls.Remove( child );
				}
				child = value;
				if( child != null )
				{
					child.Location = Point.Empty;
					Controls.Add( child );
					child.Layout += Child_Layout;
				}
			}
		}

		[DefaultValue( SizeToContentMode.None )]
		public SizeToContentMode SizeToContentMode { get; set; }

		/// <summary>The popup's bounds on the screen.</summary>
		[Browsable( false )]
		public Rectangle ActualBounds
		{
			get { return Bounds; }
		}

		/// <summary>True while shown; the stand-in has no closing animation.</summary>
		[Browsable( false )]
		public bool VisibleOrHiding
		{
			get { return Visible; }
		}

		public override Size GetPreferredSize( Size proposedSize )
		{
			return child == null ? Size.Empty : child.GetPreferredSize( Size.Empty );
		}

		void Child_Layout( object sender, forms.LayoutEventArgs e )
		{
			if( SizeToContentMode == SizeToContentMode.WidthOrHeightChanged && Visible && !resizing )
				InvalidateActualBounds();
		}

		/// <summary>Sizes the popup to its child again, keeping it where it is anchored.</summary>
		public void InvalidateActualBounds()
		{
			if( !Visible )
				return;
			if( OwnerDropDown != null )
				Place( OwnerDropDown );
			else
				ApplyBounds( new Rectangle( Location, PreferredSize ) );
		}

		void ApplyBounds( Rectangle bounds )
		{
			resizing = true;
			try
			{
				Bounds = bounds;
				if( child != null )
					child.Bounds = new Rectangle( Point.Empty, bounds.Size );
			}
			finally
			{
				resizing = false;
			}
		}

		/// <summary>
		/// Opens the popup at its owner. It goes below the owner (above when the screen has no room
		/// below); beside it when the owner sits in another popup (a submenu) or is a side strip
		/// taller than the popup is wide.
		/// </summary>
		internal void ShowFor( DropDown owner )
		{
			OwnerDropDown = owner;
			// Shown first so that the child's items report their own visibility when measured.
			ApplyBounds( new Rectangle( -20000, -20000, 1, 1 ) );
			ShowPopup( owner.FindForm() );
			Place( owner );
		}

		void Place( forms.Control owner )
		{
			if( child != null )
				child.PerformLayout();
			Size size = PreferredSize;
			Rectangle ownerRect = owner.RectangleToScreen( owner.ClientRectangle );
			Rectangle screen = forms.Screen.FromRectangle( ownerRect ).WorkingArea;
			Point location;
			bool beside = owner is Control && ( (Control)owner ).IsInPopup || ownerRect.Height > size.Width;
			if( beside )
			{
				location = new Point( ownerRect.Right, ownerRect.Top );
				if( location.X + size.Width > screen.Right )
					location.X = ownerRect.Left - size.Width;
			}
			else
			{
				PopupPlacementMode mode = owner is DropDown ? ( (DropDown)owner ).PopupPlacementMode : PopupPlacementMode.BelowToRight;
				location = new Point( mode == PopupPlacementMode.BelowToLeft ? ownerRect.Right - size.Width : ownerRect.Left, ownerRect.Bottom );
				if( location.Y + size.Height > screen.Bottom )
					location.Y = ownerRect.Top - size.Height;
			}
			location.X = Math.Max( screen.Left, Math.Min( location.X, screen.Right - size.Width ) );
			location.Y = Math.Max( screen.Top, Math.Min( location.Y, screen.Bottom - size.Height ) );
			ApplyBounds( new Rectangle( location, size ) );
		}

		protected void ShowPopup( forms.IWin32Window owner )
		{
			if( filter == null )
			{
				filter = new ClickOutsideFilter();
				forms.Application.AddMessageFilter( filter );
			}
			if( !Visible )
				Show();
		}

		protected override void OnVisibleChanged( EventArgs e )
		{
			base.OnVisibleChanged( e );
			if( Visible )
			{
				if( !openPopups.Contains( this ) )
					openPopups.Add( this );
			}
			else
			{
				openPopups.Remove( this );
				// A tip is shown once: its owner makes a new one each time.
				if( this is ScreenTipPopup && IsHandleCreated )
					BeginInvoke( (forms.MethodInvoker)Dispose );
				// Submenus close with the menu they opened from.
				foreach( Popup p in openPopups.ToArray() )
				{
					if( p.OwnerDropDown != null && GetParentPopup( p.OwnerDropDown ) == this )
						p.Hide();
				}
			}
		}

		/// <summary>The popup that holds the control, or null.</summary>
		public static Popup GetParentPopup( forms.Control control )
		{
			for( forms.Control c = control; c != null; c = c.Parent )
			{
				Popup popup = c as Popup;
				if( popup != null )
					return popup;
			}
			return null;
		}

		/// <summary>Closes this popup and the popups it was opened from.</summary>
		internal void HideWithParents()
		{
			for( Popup p = this; p != null; p = p.OwnerDropDown == null ? null : GetParentPopup( p.OwnerDropDown ) )
				p.Hide();
		}

		/// <summary>True when a press on the control must leave this popup open.</summary>
		bool KeepsOpenFor( forms.Control target )
		{
			for( forms.Control c = target; c != null; )
			{
				if( c == this || c == OwnerDropDown )
					return true;
				Popup p = GetParentPopup( c );
				// Presses in a submenu of this popup keep it open.
				c = p == null || p.OwnerDropDown == null ? null : (forms.Control)p.OwnerDropDown;
			}
			return false;
		}

		sealed class ClickOutsideFilter : forms.IMessageFilter
		{
			public bool PreFilterMessage( ref forms.Message m )
			{
				// Left, right and middle button presses, in and outside the client area.
				switch( m.Msg )
				{
					case 0x201: case 0x204: case 0x207: case 0xA1: case 0xA4: case 0xA7:
						break;
					default:
						return false;
				}
				forms.Control target = forms.Control.FromChildHandle( m.HWnd );
				foreach( Popup popup in openPopups.ToArray() )
				{
					if( !( popup is ScreenTipPopup ) && !popup.KeepsOpenFor( target ) )
						popup.Hide();
				}
				return false;
			}
		}
	}

	/// <summary>A vertical list of commands: buttons, drop-downs for submenus and separators.</summary>
	[ToolboxItem( false )]
	public class PopupMenu : Popup
	{
		public readonly ListWithEvents<forms.Control> Items = new ListWithEvents<forms.Control>();
		readonly MenuPanel panel;

		public PopupMenu( DropDown owner )
		{
			OwnerDropDown = owner;
			panel = new MenuPanel( this );
			Child = panel;
			Items.Changed += Items_Changed;
		}

		void Items_Changed( object sender, CollectionWithEventsChangedEventArgs<forms.Control> e )
		{
			switch( e.Action )
			{
				case CollectionWithEventsChangedAction.InsertComplete:
					if( e.Element == null )
						break;
					e.Element.Click += Item_Click;
					panel.Controls.Add( e.Element );
					panel.Controls.SetChildIndex( e.Element, e.Index );
					break;
				case CollectionWithEventsChangedAction.RemovedComplete:
					if( e.Element == null )
						break;
					e.Element.Click -= Item_Click;
					panel.Controls.Remove( e.Element );
					break;
				case CollectionWithEventsChangedAction.ClearComplete:
					foreach( forms.Control c in panel.Controls )
						c.Click -= Item_Click;
					panel.Controls.Clear();
					break;
			}
			panel.PerformLayout();
			InvalidateActualBounds();
		}

		void Item_Click( object sender, EventArgs e )
		{
			// A drop-down entry opens its submenu instead of running a command.
			if( sender is DropDown || sender is Separator )
				return;
			if( OwnerDropDown == null || OwnerDropDown.HidePopupOnClickMode != HidePopupMode.Never )
				HideWithParents();
		}

		sealed class MenuPanel : Control
		{
			const int MinimumWidth = 120;
			readonly PopupMenu menu;

			public MenuPanel( PopupMenu menu )
			{
				this.menu = menu;
				Padding = new forms.Padding( 2 );
				BackColor = Color.FromArgb( 250, 250, 250 );
			}

			IEnumerable<forms.Control> VisibleItems()
			{
				foreach( forms.Control item in menu.Items )
				{
					if( item != null && LayoutUtils.IsVisibleSelf( item ) )
						yield return item;
				}
			}

			public override Size GetPreferredSize( Size proposedSize )
			{
				int width = MinimumWidth, height = 0;
				foreach( forms.Control item in VisibleItems() )
				{
					Size s = item.GetPreferredSize( Size.Empty );
					width = Math.Max( width, s.Width );
					height += s.Height;
				}
				return new Size( width, height ) + Padding.Size;
			}

			protected override void OnLayout( forms.LayoutEventArgs levent )
			{
				Rectangle r = DeflateRectangle( ClientRectangle, Padding );
				int y = r.Top;
				foreach( forms.Control item in VisibleItems() )
				{
					int h = item.GetPreferredSize( Size.Empty ).Height;
					item.Bounds = new Rectangle( r.Left, y, r.Width, h );
					y += h;
				}
			}

			protected override void OnPaintForeground( forms.PaintEventArgs e )
			{
				using( Pen pen = new Pen( SystemColors.ControlDark ) )
					e.Graphics.DrawRectangle( pen, 0, 0, Width - 1, Height - 1 );
			}
		}
	}

	/// <summary>A small window with the text of a screen tip, shown at a point on the screen.</summary>
	[ToolboxItem( false )]
	public class ScreenTipPopup : Popup
	{
		readonly Point location;

		public ScreenTipPopup( ScreenTipData data, Point location, bool regularStyle )
		{
			this.location = location;
			Child = new TipLabel( data.Text, regularStyle );
		}

		/// <summary>The stand-in shows tips at once; kept for callers that turn animation off.</summary>
		[DefaultValue( true )]
		public bool AllowAnimation { get; set; }

		/// <summary>When set, the tip's top-left corner on the screen, measured from the screen's origin.</summary>
		public Size PlacementOffset { get; set; }

		public void Show( forms.IWin32Window owner, bool withoutActivation )
		{
			Point at = PlacementOffset.IsEmpty ? location : new Point( PlacementOffset );
			Rectangle bounds = new Rectangle( at, PreferredSize );
			// A tip must not sit under the pointer: its window would take the pointer from the
			// control it describes, which then closes it.
			Point pointer = forms.Cursor.Position;
			if( bounds.Contains( pointer ) )
				bounds.Y = pointer.Y + forms.Cursor.Current.Size.Height / 2 + 4;
			Bounds = bounds;
			Child.Bounds = new Rectangle( Point.Empty, bounds.Size );
			ShowPopup( owner );
		}

		sealed class TipLabel : Control
		{
			public TipLabel( string text, bool regularStyle )
			{
				Text = text;
				if( regularStyle )
					Font = new Font( Font, FontStyle.Bold );
				Padding = new forms.Padding( 4, 2, 4, 2 );
				BackColor = SystemColors.Info;
				ForeColor = SystemColors.InfoText;
			}

			public override Size GetPreferredSize( Size proposedSize )
			{
				Size text = forms.TextRenderer.MeasureText( Text ?? string.Empty, Font, Size.Empty, forms.TextFormatFlags.NoPadding | forms.TextFormatFlags.SingleLine );
				return text + Padding.Size + new Size( 2, 2 );
			}

			protected override void OnPaintForeground( forms.PaintEventArgs e )
			{
				forms.TextRenderer.DrawText( e.Graphics, Text, Font, DeflateRectangle( ClientRectangle, Padding ), ForeColor,
					forms.TextFormatFlags.NoPadding | forms.TextFormatFlags.SingleLine | forms.TextFormatFlags.VerticalCenter );
				using( Pen pen = new Pen( SystemColors.InfoText ) )
					e.Graphics.DrawRectangle( pen, 0, 0, Width - 1, Height - 1 );
			}
		}
	}
}
