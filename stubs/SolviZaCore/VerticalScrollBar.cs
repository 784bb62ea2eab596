// Stands in for the control framework's VerticalScrollBar and ItemScrollableControl. The scroll
// bar wraps a WinForms VScrollBar; its Value stays within Minimum..Maximum - LargeChange, the
// last value that still fills the view. The item control lists its items top to bottom, each as
// wide as the view, and scrolls them when they don't fit.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using forms = System.Windows.Forms;

namespace SolviZa
{
	public class ScrollBarValueChangedEventArgs : EventArgs
	{
		public readonly int OldValue;

		public ScrollBarValueChangedEventArgs( int oldValue )
		{
			OldValue = oldValue;
		}
	}

	[ToolboxItem( false )]
	public class VerticalScrollBar : Control
	{
		readonly forms.VScrollBar bar = new forms.VScrollBar();
		int minimum, maximum = 100, smallChange = 1, largeChange = 10, value;
		bool syncing;

		public VerticalScrollBar()
		{
			bar.Dock = forms.DockStyle.Fill;
			bar.ValueChanged += Bar_ValueChanged;
			Controls.Add( bar );
			Sync();
		}

		public event EventHandler<ScrollBarValueChangedEventArgs> ValueChanged;

		public int Minimum
		{
			get { return minimum; }
			set { minimum = value; Clamp(); }
		}

		public int Maximum
		{
			get { return maximum; }
			set { maximum = value; Clamp(); }
		}

		public int SmallChange
		{
			get { return smallChange; }
			set { smallChange = Math.Max( 1, value ); Sync(); }
		}

		public int LargeChange
		{
			get { return largeChange; }
			set { largeChange = Math.Max( 1, value ); Clamp(); }
		}

		public int Value
		{
			get { return value; }
			set
			{
				int newValue = Math.Max( minimum, Math.Min( value, Math.Max( minimum, maximum - largeChange ) ) );
				if( newValue == this.value )
					return;
				int oldValue = this.value;
				this.value = newValue;
				Sync();
				if( ValueChanged != null )
					ValueChanged( this, new ScrollBarValueChangedEventArgs( oldValue ) );
			}
		}

		void Clamp()
		{
			Sync();
			Value = value;
			Sync();
		}

		void Sync()
		{
			syncing = true;
			try
			{
				// The inner bar reaches Maximum - LargeChange + 1, hence the - 1.
				bar.Minimum = minimum;
				bar.Maximum = Math.Max( minimum, maximum - 1 );
				bar.LargeChange = largeChange;
				bar.SmallChange = smallChange;
				bar.Value = Math.Max( bar.Minimum, Math.Min( value, bar.Maximum ) );
			}
			finally
			{
				syncing = false;
			}
		}

		void Bar_ValueChanged( object sender, EventArgs e )
		{
			if( !syncing )
				Value = bar.Value;
		}
	}

	/// <summary>A scrollable list of items, each shown by a control (the item itself when it is one).</summary>
	public class ItemScrollableControl<TItem, TItemControl> : Control
		where TItem : class
		where TItemControl : forms.Control
	{
		readonly ListWithEvents<TItem> items = new ListWithEvents<TItem>();
		readonly List<TItem> knownItems = new List<TItem>();
		readonly VerticalScrollBar vScrollBar = new VerticalScrollBar();
		bool vScrollBarVisible;

		public ItemScrollableControl()
		{
			items.Changed += Items_Changed;
			vScrollBar.Bounds = Rectangle.Empty;
			vScrollBar.ValueChanged += delegate { PerformLayout(); Invalidate(); };
			Controls.Add( vScrollBar );
		}

		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public ListWithEvents<TItem> Items
		{
			get { return items; }
		}

		protected virtual void OnItemAdded( TItem item, TItemControl itemControl )
		{
		}

		protected virtual void OnItemRemoved( TItem item, TItemControl itemControl )
		{
		}

		static TItemControl ControlOf( TItem item )
		{
			return item as TItemControl;
		}

		void Items_Changed( object sender, CollectionWithEventsChangedEventArgs<TItem> e )
		{
			switch( e.Action )
			{
				case CollectionWithEventsChangedAction.InsertComplete:
					knownItems.Add( e.Element );
					AddItemControl( e.Element );
					break;
				case CollectionWithEventsChangedAction.RemovedComplete:
					knownItems.Remove( e.Element );
					RemoveItemControl( e.Element );
					break;
				case CollectionWithEventsChangedAction.ClearComplete:
					foreach( TItem item in knownItems.ToArray() )
						RemoveItemControl( item );
					knownItems.Clear();
					break;
			}
			UpdateVerticalScrollBar();
			PerformLayout();
			Invalidate();
		}

		void AddItemControl( TItem item )
		{
			TItemControl itemControl = ControlOf( item );
			if( itemControl != null )
			{
				Controls.Add( itemControl );
				Controls.SetChildIndex( itemControl, items.IndexOf( item ) );
			}
			OnItemAdded( item, itemControl );
		}

		void RemoveItemControl( TItem item )
		{
			TItemControl itemControl = ControlOf( item );
			if( itemControl != null )
				Controls.Remove( itemControl );
			OnItemRemoved( item, itemControl );
		}

		IEnumerable<TItemControl> VisibleItemControls()
		{
			foreach( TItem item in items )
			{
				TItemControl c = ControlOf( item );
				if( c != null && LayoutUtils.IsVisibleSelf( c ) )
					yield return c;
			}
		}

		/// <summary>The area the items are laid out in: the display rectangle less the scroll bar.</summary>
		[Browsable( false )]
		public Rectangle ContentRectangle
		{
			get
			{
				Rectangle r = DisplayRectangle;
				if( vScrollBarVisible )
					r.Width -= forms.SystemInformation.VerticalScrollBarWidth;
				return r;
			}
		}

		int ItemsHeight( int width )
		{
			int height = 0;
			foreach( TItemControl c in VisibleItemControls() )
				height += c.GetPreferredSize( new Size( width, 0 ) ).Height;
			return height;
		}

		public override Size GetPreferredSize( Size proposedSize )
		{
			int width = 0;
			foreach( TItemControl c in VisibleItemControls() )
				width = Math.Max( width, c.GetPreferredSize( Size.Empty ).Width );
			return new Size( width, ItemsHeight( width ) ) + Padding.Size;
		}

		/// <summary>Shows the scroll bar when the items are taller than the view, and sets its range.</summary>
		public void UpdateVerticalScrollBar()
		{
			Rectangle view = DisplayRectangle;
			int height = ItemsHeight( view.Width );
			if( height > view.Height && view.Height > 0 )
			{
				vScrollBarVisible = true;
				vScrollBar.Maximum = ItemsHeight( ContentRectangle.Width );
				vScrollBar.LargeChange = view.Height;
				vScrollBar.SmallChange = 12;
			}
			else
			{
				vScrollBarVisible = false;
				vScrollBar.Value = 0;
			}
			PerformLayout();
		}

		public void ResetVerticalScrollBar()
		{
			vScrollBar.Value = 0;
			PerformLayout();
		}

		/// <summary>Scrolls the least distance that brings the item's control fully into view.</summary>
		public void EnsureItemVisible( TItem item )
		{
			TItemControl c = ControlOf( item );
			if( c == null || !vScrollBarVisible )
				return;
			Rectangle view = ContentRectangle;
			if( c.Top < view.Top )
				vScrollBar.Value += c.Top - view.Top;
			else if( c.Bottom > view.Bottom )
				vScrollBar.Value += Math.Min( c.Bottom - view.Bottom, c.Top - view.Top );
			PerformLayout();
		}

		protected override void OnSizeChanged( EventArgs e )
		{
			base.OnSizeChanged( e );
			UpdateVerticalScrollBar();
		}

		protected override void OnMouseWheel( forms.MouseEventArgs e )
		{
			base.OnMouseWheel( e );
			if( vScrollBarVisible )
				vScrollBar.Value -= e.Delta / forms.SystemInformation.MouseWheelScrollDelta * 36;
		}

		protected override void OnLayout( forms.LayoutEventArgs levent )
		{
			Rectangle view = ContentRectangle;
			vScrollBar.Bounds = vScrollBarVisible
				? new Rectangle( view.Right, DisplayRectangle.Top, forms.SystemInformation.VerticalScrollBarWidth, DisplayRectangle.Height )
				: Rectangle.Empty;
			int y = view.Top - ( vScrollBarVisible ? vScrollBar.Value : 0 );
			foreach( TItemControl c in VisibleItemControls() )
			{
				int h = c.GetPreferredSize( new Size( view.Width, 0 ) ).Height;
				c.Bounds = new Rectangle( view.Left, y, view.Width, h );
				y += h;
			}
		}
	}
}
