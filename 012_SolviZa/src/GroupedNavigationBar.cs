using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using drawing = System.Drawing;
using forms = System.Windows.Forms;

namespace SolviZa
{
	/// <summary>
	/// Represents the grouped navigation bar control.
	/// </summary>
	[ToolboxBitmap(typeof(GroupedNavigationBar), "ToolboxIcons.GroupedNavigationBar.ico")]
	[ToolboxItem(true)]
	[Designer(@"SolviZa.GroupedNavigationBarDesigner, SolviZa.NavigationBar.Design, Version=4.3.0.0, Culture=neutral, PublicKeyToken=3a2b400713aae6e0")]
	public class GroupedNavigationBar : Control, ISupportInitialize
	{
		#region Construction

		/// <summary>
		/// Runs once per process before the first instance. Loads the default embedded theme only
		/// when no NavigationBar theme is loaded yet and the skin editor is not active, so a theme
		/// loaded earlier is kept.
		/// </summary>
		static GroupedNavigationBar()
		{
			if( !SkinManager.SkinEditorMode && !SkinManager.IsThemeLoaded( Product.NavigationBar ) )
				SkinManager.LoadDefaultEmbeddedTheme( Product.NavigationBar, false );

			// Registers one shared listener for all instances. The handlers object is a static
			// field, so it stays referenced for the process lifetime.
			InputSpy.RegisterListener( inputSpyEventHandlers );
		}

		/// <summary>
		/// Instantiates a new instance of the <see cref="GroupedNavigationBar"/> class.
		/// </summary>
		public GroupedNavigationBar()
		{
			// The groups collection and its Changed handler must exist before anything else. Every
			// insert, remove or clear goes through Groups_Changed, which builds the headers,
			// borders and dictionaries that layout reads.
			this.groups = new ListWithEvents<NavigationBarGroup>();
			this.groups.Changed += Groups_Changed;
			this.visibleGroups = new List<NavigationBarGroup>();

			// Layout stays suspended while the fixed child controls are created and added.
			// ResumeLayout(false) then avoids a layout pass before any group exists.
			this.SuspendLayout();
			try
			{
				this.Size = new drawing.Size( 100, 300 );

				// Every fixed child starts with empty bounds. OnLayout and the mode-specific
				// layout methods give it real bounds only when the current mode uses it.
				this.VScrollBar = new VerticalScrollBar();
				this.VScrollBar.Bounds = drawing.Rectangle.Empty;
				this.VScrollBar.ValueChanged += VScrollBar_ValueChanged;
				this.Controls.Add( this.VScrollBar );

				this.caption = new NavigationBarCaption( this );
				this.caption.Bounds = drawing.Rectangle.Empty;
				this.Controls.Add( this.caption );

				this.outlookIconBar = new NavigationBarOutlookIconBar( this );
				this.outlookIconBar.Bounds = drawing.Rectangle.Empty;
				this.Controls.Add( this.outlookIconBar );

				// In Normal mode, group headers, borders and contents are hosted inside this
				// container rather than directly in the control. The BehaviorMode setter moves
				// them between the two hosts.
				this.normalModeContentContainer = new GroupedNavigationBarNormalModeContentContainer( this );
				this.normalModeContentContainer.Bounds = drawing.Rectangle.Empty;
				this.Controls.Add( this.normalModeContentContainer );

				this.outlookModeMaximizedLayoutModeUpperBorder = new NavigationBarGroupHeaderUpperBorderLine( this );
				this.outlookModeMaximizedLayoutModeUpperBorder.Bounds = drawing.Rectangle.Empty;
				this.Controls.Add( this.outlookModeMaximizedLayoutModeUpperBorder );

				this.normalModeExpandedContentTopBorder = new NavigationBarGroupHeaderUpperBorderLine( this );
				this.normalModeExpandedContentTopBorder.Bounds = drawing.Rectangle.Empty;
				this.Controls.Add( this.normalModeExpandedContentTopBorder );

				this.outlookHeadersSplitter = new NavigationBarOutlookHeadersSplitter( this );
				this.outlookHeadersSplitter.Bounds = drawing.Rectangle.Empty;
				this.Controls.Add( this.outlookHeadersSplitter );

				this.outlookMinimizedContentDropDown = new NavigationBarOutlookMinimizedContentDropDown( this );
				this.outlookMinimizedContentDropDown.Bounds = drawing.Rectangle.Empty;
				this.Controls.Add( this.outlookMinimizedContentDropDown );
			}
			finally
			{
				this.ResumeLayout( false );
			}
		}

		#endregion // Construction

		#region Child controls and collections

		static readonly InputSpyEventHandlers inputSpyEventHandlers = new InputSpyEventHandlers();

		/// <summary>
		/// The embedded vertical scroll bar.
		/// </summary>
		public readonly VerticalScrollBar VScrollBar;

		readonly NavigationBarCaption caption;
		readonly NavigationBarOutlookIconBar outlookIconBar;
		readonly GroupedNavigationBarNormalModeContentContainer normalModeContentContainer;
		readonly NavigationBarGroupHeaderUpperBorderLine outlookModeMaximizedLayoutModeUpperBorder;
		readonly NavigationBarGroupHeaderUpperBorderLine normalModeExpandedContentTopBorder;
		readonly NavigationBarOutlookHeadersSplitter outlookHeadersSplitter;
		readonly NavigationBarOutlookMinimizedContentDropDown outlookMinimizedContentDropDown;

		readonly ListWithEvents<NavigationBarGroup> groups;
		readonly List<NavigationBarGroup> visibleGroups;
		/// <summary>
		/// The following collections are all keyed or indexed by group and must stay in step with
		/// Groups. Groups_Changed is the only place that adds to or removes from them.
		/// GetHeaderByGroup and GetUpperBorderByGroup use the dictionary indexer, so a group that
		/// is not registered throws KeyNotFoundException.
		/// </summary>
		readonly List<NavigationBarGroupHeader> groupHeadersList = new List<NavigationBarGroupHeader>();
		readonly Dictionary<NavigationBarGroup, NavigationBarGroupHeader> groupsAndHeadersDictionary = new Dictionary<NavigationBarGroup, NavigationBarGroupHeader>();
		readonly Dictionary<NavigationBarGroup, forms.Control> groupsAndContentControlsDictionary = new Dictionary<NavigationBarGroup, forms.Control>();
		/// <summary>
		/// Remembers a content control's height from when it was hosted outside Normal mode.
		/// Switching back to Normal restores that height, because Accordion and Outlook layouts
		/// resize the control to fill the available space.
		/// </summary>
		readonly Dictionary<forms.Control, int> controlsAndHeightsDictionary = new Dictionary<forms.Control, int>();
		readonly List<NavigationBarGroupHeaderUpperBorderLine> groupHeadersUpperBorderList = new List<NavigationBarGroupHeaderUpperBorderLine>();
		readonly Dictionary<NavigationBarGroup, NavigationBarGroupHeaderUpperBorderLine> groupsAndHUBL_Dictionary = new Dictionary<NavigationBarGroup, NavigationBarGroupHeaderUpperBorderLine>();

		bool vScrollBarVisible;
		bool allowInvokingOutlookModeIconBarButtonClick;
		/// <summary>
		/// Set while LayoutContentInNormalMode corrects the scroll value itself. This stops
		/// VScrollBar_ValueChanged from shifting children that are about to be laid out again
		/// anyway.
		/// </summary>
		bool suppressScrollBarValueChangedMethodCall;
		bool initializationInProgress;

		#endregion // Child controls and collections

		#region DefaultSize

		protected override drawing.Size DefaultSize
		{
			get { return new drawing.Size( 200, 100 ); }
		}

		#endregion // DefaultSize

		#region FlipContentInRtlMode

		protected internal override bool FlipContentInRtlMode
		{
			get
			{
				return true;
			}
		}

		#endregion // FlipContentInRtlMode

		#region HitTest

		/// <summary>
		/// Gets information about child control at a point in local coordinates.
		/// </summary>
		/// <param name="clientPoint">The point in local coordinates to hit test.</param>
		/// <returns>Information about the child control at the point or null if there's no child control at the point.</returns>
		public NavigationBarHitTestResult HitTest( drawing.Point clientPoint )
		{
			// GetChildAtPoint returns only direct children, so the search goes down to the deepest
			// control at the point. The lookups below then test that control and its ancestors,
			// so the first match is the control itself or one of its parents.
			forms.Control child = this.GetChildAtPoint( clientPoint );
			if( child == null || !Control.IsChild( this, child ) )
				return null;

			drawing.Point screenPoint = this.PointToScreen( clientPoint );
			for( forms.Control inner = child.GetChildAtPoint( child.PointToClient( screenPoint ) ); inner != null; inner = inner.GetChildAtPoint( inner.PointToClient( screenPoint ) ) )
				child = inner;

			NavigationBarItem item = FindParentControlOfType<NavigationBarItem>( child );
			if( item != null )
				return new NavigationBarHitTestResult( NavigationBarHitTestResultType.Item, child, item );

			NavigationBarGroupHeader nbgh = FindParentControlOfType<NavigationBarGroupHeader>( child );
			if( nbgh != null )
				return new NavigationBarHitTestResult( NavigationBarHitTestResultType.Group, child, nbgh.Group );

			NavigationBarOutlookIconBarHeaderButton nbib = FindParentControlOfType<NavigationBarOutlookIconBarHeaderButton>( child );
			if( nbib != null )
				return new NavigationBarHitTestResult( NavigationBarHitTestResultType.Group, child, nbib.Group );

			return new NavigationBarHitTestResult( NavigationBarHitTestResultType.Other, child, null );
		}

		/// <summary>
		/// Walks up the Parent chain starting at the control itself. Returns null when neither the
		/// control nor any ancestor is a T.
		/// </summary>
		static T FindParentControlOfType<T>( forms.Control control ) where T : forms.Control
		{
			while( control != null )
			{
				if( control is T )
					break;
				control = control.Parent;
			}
			return (T)control;
		}

		#endregion // HitTest

		#region ItemsNativeFont

		NativeFont itemFont;
		/// <summary>
		/// Gets the native font.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public NativeFont ItemsNativeFont
		{
			get
			{
				drawing.Font itemsFont = this.ItemsFont;
				if( itemsFont == null )
					return null;
				// The native font is cached and compared by reference. It is rebuilt, and the
				// previous one disposed, only when ItemsFont refers to a different Font object. A
				// null font returns null and leaves the cache untouched.
				if( this.itemFont == null || this.itemFont.Font != this.ItemsFont )
				{
					if( this.itemFont != null )
						this.itemFont.Dispose();
					this.itemFont = new NativeFont( this.ItemsFont );
				}
				return this.itemFont;
			}
		}

		#endregion // ItemsNativeFont

		#region ItemsFont

		drawing.Font itemsFont;
		/// <summary>
		/// Gets or sets the font for the items.
		/// </summary>
		[DefaultValue( null )]
		[Category( "Items" )]
		[Description( "Gets or sets the font for the items." )]
		public drawing.Font ItemsFont
		{
			get
			{
				return this.itemsFont;
			}
			set
			{
				if( this.itemsFont == value )
					return;

				this.itemsFont = value;
				PerformLayouts();
			}
		}

		#endregion // ItemsFont

		#region ItemPadding

		/// <summary>
		/// Determines whether the <see cref="ItemPadding"/> property should be persisted.
		/// </summary>
		/// <returns><see langword="true"/> if the property should be persisted, <see langword="false"/> otherwise.</returns>
		public bool ShouldSerializeItemPadding()
		{
			return itemPadding != NavigationBarGroupItemsContainer.DefaultItemPadding;
		}

		Padding itemPadding = NavigationBarGroupItemsContainer.DefaultItemPadding;
		/// <summary>
		/// Gets or sets the item padding.
		/// </summary>
		[Description( "Gets or sets the item padding." )]
		[Category( "Items" )]
		public Padding ItemPadding
		{
			get
			{
				return this.itemPadding;
			}
			set
			{
				if( this.itemPadding == value )
					return;

				this.itemPadding = value;
				PerformLayouts();
			}
		}

		#endregion // ItemPadding

		#region MeasureGroupHeaderHeight

		/// <summary>
		/// Occurs when the appearance settings are needed for a group header.
		/// </summary>
		public event EventHandler<NavigationBarGroupHeaderHeightEventArgs> MeasureGroupHeaderHeight;

		/// <summary>
		/// Gets the group header height for a group.
		/// </summary>
		/// <param name="group">Group.</param>
		/// <returns>Overriden height of the group header or null if the control's PaintManager decides the value.</returns>
		public int? GetCustomGroupHeaderHeight( NavigationBarGroup group )
		{
			// The header height is null unless a MeasureGroupHeaderHeight handler sets it. With no
			// subscribers, the paint manager's value is used.
			NavigationBarGroupHeaderHeightEventArgs e = new NavigationBarGroupHeaderHeightEventArgs( group );
			if( MeasureGroupHeaderHeight != null )
				MeasureGroupHeaderHeight( this, e );
			return e.GroupHeaderHeight;
		}

		#endregion // MeasureGroupHeaderHeight

		#region ItemDisplayMode

		GroupedNavigationBarItemDisplayMode itemDisplayMode = GroupedNavigationBarItemDisplayMode.SmallImageTextHorizontal;
		/// <summary>
		/// Gets or sets the display mode for the items.
		/// </summary>
		[Category( "Items" )]
		[DefaultValue( GroupedNavigationBarItemDisplayMode.SmallImageTextHorizontal )]
		[Description( "Gets or sets the display mode for the items." )]
		public GroupedNavigationBarItemDisplayMode ItemDisplayMode
		{
			get
			{
				return this.itemDisplayMode;
			}
			set
			{
				if( this.itemDisplayMode == value )
					return;

				this.itemDisplayMode = value;
				PerformLayouts();
			}
		}

		#endregion // ItemDisplayMode

		#region ShowItemExpandTips

		bool showItemExpandTips = true;
		/// <summary>
		/// Gets or sets the boolean flag that determines if expand tips are required on the items.
		/// </summary>
		[Category( "Items" )]
		[DefaultValue( true )]
		[Description( "Gets or sets the boolean flag that determines if expand tips are required on the items." )]
		public bool ShowItemExpandTips
		{
			get
			{
				return this.showItemExpandTips;
			}
			set
			{
				if( this.showItemExpandTips == value )
					return;

				this.showItemExpandTips = value;
				PerformLayouts();
			}
		}

		#endregion // ShowItemExpandTips

		#region PerformLayout

		/// <summary>
		/// Forces our special layout logic for normal mode, so we don't need to invoke on LayoutContentInNormalMode explicitly.
		/// </summary>
		public new void PerformLayout()
		{
			// In Normal mode the headers and contents live inside normalModeContentContainer, so
			// that container needs its own layout pass after the control's own pass.
			base.PerformLayout();
			if( this.BehaviorMode == GroupedNavigationBarBehaviorMode.Normal && this.normalModeContentContainer != null )
				this.normalModeContentContainer.PerformLayout();
		}

		/// <summary>
		/// Used after item-related settings change. It relays out the control, recomputes the
		/// scroll bar, and then relays out the item containers that can currently be seen: every
		/// visible group's container in Outlook mode, otherwise only the expanded group's
		/// container. ExpandedGroup is null in Normal mode.
		/// </summary>
		void PerformLayouts()
		{
			PerformLayout();
			UpdateVerticalScrollBar();

			if( this.BehaviorMode == GroupedNavigationBarBehaviorMode.Outlook )
			{
				foreach( NavigationBarGroup navigationBarGroup in visibleGroups )
				{
					NavigationBarGroupItemsContainer cntrl = this.GetContentControlByGroup( navigationBarGroup ) as NavigationBarGroupItemsContainer;
					if( cntrl != null )
					{
						cntrl.PerformLayout();
						cntrl.UpdateVerticalScrollBar();
					}
				}
			}
			else if( this.ExpandedGroup != null )
			{
				NavigationBarGroupItemsContainer cntrl = this.GetContentControlByGroup( this.ExpandedGroup ) as NavigationBarGroupItemsContainer;
				if( cntrl != null )
				{
					cntrl.PerformLayout();
					cntrl.UpdateVerticalScrollBar();
				}
			}
		}

		#endregion // PerformLayout

		#region MinimizedTitleText

		string minimizedTitleText;
		/// <summary>
		/// Gets or sets the minimized title text.
		/// </summary>
		[Category( "Appearance" )]
		[DefaultValue( null )]
		[Description( "Gets or sets the minimized title text." )]
		public string MinimizedTitleText
		{
			get
			{
				return this.minimizedTitleText;
			}
			set
			{
				if( this.minimizedTitleText == value )
					return;

				this.minimizedTitleText = value;
				if( this.Minimized )
				{
					PerformLayout();
					Invalidate();
				}
			}
		}

		/// <summary>
		/// Gets the minimized title text.
		/// </summary>
		/// <returns>Minimized title text. If <see cref="MinimizedTitleText"/> is null or empty, returns the value of the <see cref="Control.Text"/> property.</returns>
		public virtual string GetMinimizedTitleText()
		{
			// Both null and an empty string fall back to the control's Text.
			return string.IsNullOrEmpty( this.minimizedTitleText ) ? this.Text : this.minimizedTitleText;
		}

		#endregion // MinimizedTitleText

		#region Controls

		/// <summary>
		/// Gets the collection of controls contained within the control.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public new forms.Control.ControlCollection Controls
		{
			get
			{
				return base.Controls;
			}
		}

		#endregion // Controls

		#region GroupHeaderNativeFont

		NativeFont groupHeaderNativeFont;
		/// <summary>
		/// Gets the native font for the group header.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public NativeFont GroupHeaderNativeFont
		{
			get
			{
				drawing.Font groupHeaderFont = this.GroupHeaderFont;
				if( groupHeaderFont == null )
					return null;
				// The same reference-compared caching as ItemsNativeFont: it is rebuilt only when
				// a different Font instance is assigned.
				if( this.groupHeaderNativeFont == null || this.groupHeaderNativeFont.Font != this.GroupHeaderFont )
				{
					if( this.groupHeaderNativeFont != null )
						this.groupHeaderNativeFont.Dispose();
					this.groupHeaderNativeFont = new NativeFont( this.GroupHeaderFont );
				}
				return this.groupHeaderNativeFont;
			}
		}

		#endregion // GroupHeaderNativeFont

		#region GroupHeaderFont

		/// <summary>
		/// Default font for group captions.
		/// </summary>
		public static readonly drawing.Font DefaultGroupHeaderFont = new System.Drawing.Font( Control.DefaultFont, FontStyle.Bold );

		drawing.Font groupHeaderFont = DefaultGroupHeaderFont;
		/// <summary>
		/// Determines whether the <see cref="GroupHeaderFont"/> property should be persisted.
		/// </summary>
		/// <returns><see langword="true"/> if the property should be persisted, <see langword="false"/> otherwise.</returns>
		public bool ShouldSerializeGroupHeaderFont()
		{
			// Compared by reference, so an equal but separately created font is still serialized.
			return this.groupHeaderFont != DefaultGroupHeaderFont;
		}

		/// <summary>
		/// Gets or sets the group header font.
		/// </summary>
		[Description( "Gets or sets the group header font." )]
		[Category( "Appearance" )]
		public drawing.Font GroupHeaderFont
		{
			get
			{
				return this.groupHeaderFont;
			}
			set
			{
				if( this.groupHeaderFont == value )
					return;

				this.groupHeaderFont = value;
				PerformLayout();
				UpdateVerticalScrollBar();
				Invalidate();
			}
		}

		#endregion // GroupHeaderFont

		#region MinimizedTitleNativeFont

		NativeFont minimizedTitleNativeFont;
		/// <summary>
		/// Gets the native font for the minimized title.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public NativeFont MinimizedTitleNativeFont
		{
			get
			{
				drawing.Font minimizedTitleFont = this.MinimizedTitleFont;
				if( minimizedTitleFont == null )
					return null;
				if( this.minimizedTitleNativeFont == null || this.minimizedTitleNativeFont.Font != this.MinimizedTitleFont )
				{
					if( this.minimizedTitleNativeFont != null )
						this.minimizedTitleNativeFont.Dispose();
					this.minimizedTitleNativeFont = new NativeFont( this.MinimizedTitleFont );
				}
				return this.minimizedTitleNativeFont;
			}
		}

		#endregion // MinimizedTitleNativeFont

		#region MinimizedTitleFont

		/// <summary>
		/// Default font for minimized control title.
		/// </summary>
		public static readonly drawing.Font DefaultMinimizedTitleFont = new drawing.Font( Control.DefaultFont.FontFamily, 12, FontStyle.Bold );

		drawing.Font minimizedTitleFont = DefaultMinimizedTitleFont;
		/// <summary>
		/// Determines whether the <see cref="MinimizedTitleFont"/> property should be persisted.
		/// </summary>
		/// <returns><see langword="true"/> if the property should be persisted, <see langword="false"/> otherwise.</returns>
		public bool ShouldSerializeMinimizedTitleFont()
		{
			return this.minimizedTitleFont != DefaultMinimizedTitleFont;
		}

		/// <summary>
		/// Gets or sets the minimized title font.
		/// </summary>
		[Description( "Gets or sets the minimized title font." )]
		[Category( "Appearance" )]
		public drawing.Font MinimizedTitleFont
		{
			get
			{
				return this.minimizedTitleFont;
			}
			set
			{
				if( this.minimizedTitleFont == value )
					return;

				this.minimizedTitleFont = value;
				PerformLayout();
				UpdateVerticalScrollBar();
				Invalidate();
			}
		}

		#endregion // MinimizedTitleFont

		#region CaptionNativeFont

		NativeFont captionNativeFont;
		/// <summary>
		/// Gets the native font for the Outlook caption.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		protected internal NativeFont CaptionNativeFont
		{
			get
			{
				drawing.Font captionFont = this.CaptionFont;
				if( captionFont == null )
					return null;
				if( this.captionNativeFont == null || this.captionNativeFont.Font != this.CaptionFont )
				{
					if( this.captionNativeFont != null )
						this.captionNativeFont.Dispose();
					this.captionNativeFont = new NativeFont( this.CaptionFont );
				}
				return this.captionNativeFont;
			}
		}

		#endregion // CaptionNativeFont

		#region CaptionFont

		/// <summary>
		/// Determines whether the <see cref="CaptionFont"/> property should be persisted.
		/// </summary>
		/// <returns><see langword="true"/> if the property should be persisted, <see langword="false"/> otherwise.</returns>
		public bool ShouldSerializeCaptionFont()
		{
			return this.captionFont != DefaultCaptionFont;
		}

		/// <summary>
		/// Default font for Outlook caption.
		/// </summary>
		public static readonly drawing.Font DefaultCaptionFont = new drawing.Font( Control.DefaultFont.FontFamily, 12, FontStyle.Bold );

		drawing.Font captionFont = DefaultCaptionFont;
		/// <summary>
		/// Gets or sets the caption font.
		/// </summary>
		[Category( "Appearance" )]
		[Description( "Gets or sets the caption font." )]
		public drawing.Font CaptionFont
		{
			get
			{
				return this.captionFont;
			}
			set
			{
				if( this.captionFont == value )
					return;
				this.captionFont = value;
				PerformLayout();
				UpdateVerticalScrollBar();
				Invalidate();
			}
		}

		#endregion // CaptionFont

		#region CenterGroupHeadersText

		bool centerGroupHeaderText = false;
		/// <summary>
		/// Gets or sets the boolean flag that determines if the group header titles whould be centered horizontally.
		/// </summary>
		[DefaultValue( false )]
		[Category( "Appearance" )]
		[Description( "Gets or sets the boolean flag that determines if the group header titles whould be centered horizontally." )]
		public bool CenterGroupHeadersText
		{
			get
			{
				return this.centerGroupHeaderText;
			}
			set
			{
				if( this.centerGroupHeaderText == value )
					return;

				this.centerGroupHeaderText = value;
				Invalidate();
			}
		}

		#endregion // CenterGroupHeadersText

		#region ProcessMouseWheel / OnMouseWheel

		/// <summary>
		/// Hook for mouse wheel input in the whole process. It finds the navigation bar under the
		/// cursor, either the control itself or the nearest GroupedNavigationBar ancestor of the
		/// control under the cursor. It returns true only when that bar actually scrolled.
		/// </summary>
		static bool ProcessMouseWheel( InputSpyMouseEventArgs e )
		{
			Point mousePosition = Cursor.Position;
			forms.Control control = Control.FromPoint( mousePosition );
			GroupedNavigationBar navigationBar = control as GroupedNavigationBar;
			if( navigationBar == null )
			{
				if( control == null )
					return false;

				for( forms.Control parent = control.Parent; parent != null; parent = parent.Parent )
				{
					navigationBar = parent as GroupedNavigationBar;
					if( navigationBar != null )
						break;
				}

				if( navigationBar == null )
					return false;
			}

			// When focus is inside the bar, the wheel is left to normal message routing, so the
			// focused child or OnMouseWheel handles it. This prevents scrolling twice.
			if( WinApi.IsChild( navigationBar.Handle, WinApi.GetFocus() ) != 0 )
				return false;

			if( !navigationBar.Enabled )
				return false;

			Point clientLoc = navigationBar.PointToClient( mousePosition );
			return navigationBar.ScrollByMouseWheel( new MouseEventArgs( e.Button, e.Clicks, clientLoc.X, clientLoc.Y, e.Delta ) );
		}

		/// <summary>
		/// Returns false when nothing moved, so the caller can let the message go on. Scrolling up
		/// stops at 0, and scrolling down stops at Maximum - LargeChange, the last value that still
		/// fills the viewport.
		/// </summary>
		bool ScrollByMouseWheel( MouseEventArgs e )
		{
			if( !this.vScrollBarVisible )
				return false;

			// One notch is normally a Delta of 120, equal to MouseWheelScrollDelta, which gives
			// delta = -1 when scrolling up and +1 when scrolling down. Integer division drops
			// partial notches: a Delta of 60 gives 0.
			int delta = -e.Delta / SystemInformation.MouseWheelScrollDelta;
			// Each notch moves 36 pixels, which is 3 steps of 12. The 12 matches SmallChange set
			// in UpdateVerticalScrollBar. Example: one notch down gives units = 36.
			int units = delta * 12 * 3;

			if( units < 0 )
			{
				if( this.VScrollBar.Value <= 0 )
					return false;
			}

			// Example: Maximum 500 and LargeChange 200 give scrollMax 300. At Value 280, one notch
			// down would reach 316, so the value is clamped to 300. At 300 it returns false.
			int scrollMax = VScrollBar.Maximum - this.VScrollBar.LargeChange;
			if( units > 0 )
			{
				if( this.VScrollBar.Value + units >= scrollMax )
				{
					if( this.VScrollBar.Value < scrollMax )
					{
						this.VScrollBar.Value = scrollMax;
						return true;
					}
					else
						return false;
				}
			}

			// Only the lower limit has been checked on the way up. For example, Value 20 with
			// units -36 is passed on as -16 and relies on the scroll bar's own range handling.
			this.VScrollBar.Value = this.VScrollBar.Value + units;
			return true;
		}

		protected override void OnMouseWheel( MouseEventArgs e )
		{
			base.OnMouseWheel( e );
			ScrollByMouseWheel( e );
		}

		#endregion // ProcessMouseWheel / OnMouseWheel

		#region OutlookHeadersSplitterVisible

		bool outlookHeadersSplitterVisible = true;
		/// <summary>
		/// Gets or sets the boolean flag that determines if the outlook headers splitter is visible.
		/// </summary>
		[Category( "Outlook Mode" )]
		[DefaultValue( true )]
		[Description( "Gets or sets the boolean flag that determines if the outlook headers splitter is visible." )]
		public bool OutlookHeadersSplitterVisible
		{
			get
			{
				return this.outlookHeadersSplitterVisible;
			}
			set
			{
				if( this.outlookHeadersSplitterVisible == value )
					return;

				this.outlookHeadersSplitterVisible = value;
				ReflectGroupPreferredSizeChanged();
				Invalidate();
			}
		}

		#endregion // OutlookHeadersSplitterVisible

		#region IsOutlookMinimizedContentPopupOpen

		/// <summary>
		/// Gets or sets the boolean flag that determines if the outlook minimized content popup is open.
		/// </summary>
		/// <value>
		/// <para>
		/// 	<see langword="true"/> flag value is to show the minimized content popup.
		/// </para>
		/// <para>
		/// 	<see langword="false"/> flag value is to hide the minimized content popup.
		/// </para>
		/// </value>
		/// <exception cref="InvalidOperationException">
		/// 	This exception is thrown if the control is not minimized and the property is being set.
		/// </exception>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Description( "Gets or sets the boolean flag that determines if the outlook minimized content popup is open." )]
		public bool IsOutlookMinimizedContentPopupOpen
		{
			get
			{
				if( !this.Minimized )
					return false;
				// Outside the minimized state the popup is reported as closed, whatever state the
				// drop-down holds.
				return this.outlookMinimizedContentDropDown.IsPopupOpen;
			}
			set
			{
				// Setting this property is only valid while minimized, and Minimized can only
				// become true in Outlook mode.
				if( !this.Minimized )
					throw new InvalidOperationException( "You can access this property only for a minimized Outlook navigation bar." );

				this.outlookMinimizedContentDropDown.IsPopupOpen = value;
			}
		}

		#endregion // IsOutlookMinimizedContentPopupOpen

		#region OutlookMinimizedContentPopupUserDefinedWidth

		int? outlookMinimizedContentPopupUserDefinedWidth;
		/// <summary>
		/// Gets or sets the user-defined width for the minimized content popup.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Description( "Gets or sets the minimized content popup user-defined width." )]
		public int? OutlookMinimizedContentPopupUserDefinedWidth
		{
			get
			{
				return this.outlookMinimizedContentPopupUserDefinedWidth;
			}
			set
			{
				this.outlookMinimizedContentPopupUserDefinedWidth = value;
			}
		}

		#endregion // OutlookMinimizedContentPopupUserDefinedWidth

		#region OnGroupVisibilityChanged

		/// <summary>
		/// Raises the GroupVisibilityChanged event.
		/// </summary>
		/// <param name="group">Group.</param>
		protected virtual void OnGroupVisibilityChanged( NavigationBarGroup group )
		{
		}

		#endregion // OnGroupVisibilityChanged

		#region GroupVisibilityChanged

		/// <summary>
		/// Occurs when the group visiblility changes.
		/// </summary>
		[Category( "Behavior" )]
		[Description( "Occurs when the group visiblility changes." )]
		public event EventHandler<NavigationBarGroupEventArgs> GroupVisibilityChanged;

		#endregion // GroupVisibilityChanged

		#region SelectedItem

		NavigationBarItem selectedItem;
		/// <summary>
		/// Gets or sets the selected item.
		/// </summary>
		[Browsable( false )]
		[Description( "Gets or sets the selected item." )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public NavigationBarItem SelectedItem
		{
			get
			{
				return this.selectedItem;
			}
			set
			{
				// Raised on every assignment, even when the same item is assigned again. Both the
				// old and the new item are repainted so the selection highlight moves.
				NavigationBarItem oldValue = this.selectedItem;
				this.selectedItem = value;
				if( oldValue != null )
					oldValue.Invalidate();
				if( this.selectedItem != null )
					this.selectedItem.Invalidate();

				if( this.selectedItemChanged != null )
					this.selectedItemChanged( this, new PropertyChangedEventArgs<NavigationBarItem>( oldValue ) );
				this.OnSelectedItemChanged( oldValue );
			}
		}

		/// <summary>
		/// Raises the <see cref="SelectedItemChanged"/> event.
		/// </summary>
		/// <param name="oldValue">Previous value of the <see cref="SelectedItem"/> property.</param>
		protected virtual void OnSelectedItemChanged( NavigationBarItem oldValue )
		{
		}

		PropertyChangedEventHandler<NavigationBarItem> selectedItemChanged;
		/// <summary>
		/// Occurs when the selected item changes.
		/// </summary>
		[Category( "Behavior" )]
		[Description( "Occurs when the selected item changes." )]
		public event PropertyChangedEventHandler<NavigationBarItem> SelectedItemChanged
		{
			add
			{
				this.selectedItemChanged += value;
			}
			remove
			{
				this.selectedItemChanged -= value;
			}
		}

		#endregion // SelectedItem

		#region ItemClick

		/// <summary>
		/// Invokes the ItemClick event handler.
		/// </summary>
		/// <param name="item">Item.</param>
		protected internal void InvokeItemClick( NavigationBarItem item )
		{
			this.OnItemClick( item );
			if( itemClick != null )
				this.itemClick( this, new GroupedNavigationBarItemEventArgs( item ) );
		}

		/// <summary>
		/// Raises the ItemClick event.
		/// </summary>
		/// <param name="item">Item.</param>
		protected virtual void OnItemClick( NavigationBarItem item )
		{
		}

		EventHandler<GroupedNavigationBarItemEventArgs> itemClick;
		/// <summary>
		/// Occurs when the user clicks the item in Action action mode.
		/// </summary>
		[Category( "Behavior" )]
		[Description( "Occurs when the user clicks the item in Action action mode." )]
		public event EventHandler<GroupedNavigationBarItemEventArgs> ItemClick
		{
			add
			{
				this.itemClick += value;
			}
			remove
			{
				this.itemClick -= value;
			}
		}

		#endregion // ItemClick

		#region GroupLocalRadioScope

		bool groupLocalRadioScope;
		/// <summary>
		/// Gets or sets the boolean flag that determines if items radio group should be restricted by item container scope.
		/// </summary>
		[Category( "Behavior" )]
		[DefaultValue( false )]
		[Description( "Gets or sets the boolean flag that determines if items radio group should be restricted by item container scope." )]
		public bool GroupLocalRadioScope
		{
			get
			{
				return this.groupLocalRadioScope;
			}
			set
			{
				if( this.groupLocalRadioScope == value )
					return;

				this.groupLocalRadioScope = value;
				// Only the content area is repainted. Radio scope affects how items are drawn, not
				// their layout.
				base.Invalidate( this.ContentRectangle );
			}
		}

		#endregion // GroupLocalRadioScope

		#region GetOutlookGroupHeadersBottom

		/// <summary>
		/// Gets the vertical position of the group headers bottom position in Outlook mode in local coordinates.
		/// </summary>
		/// <returns>The vertical position of the group headers bottom position in Outlook mode in local coordinates.</returns>
		protected internal int GetOutlookGroupHeadersBottom()
		{
			// In Outlook mode the group headers stack upward from the top of the icon bar. Without
			// the icon bar they stack from the bottom of the bordered display rectangle.
			if( !this.OutlookIconBarVisible )
			{
				var thisClientRect = this.DisplayRectangle;
				return thisClientRect.Bottom;
			}
			return outlookIconBar.Bounds.Top;
		}

		#endregion // GetOutlookGroupHeadersBottom

		#region Outlook mode icon bar items

		/// <summary>
		/// Gets the image for the Show More Buttons popup menu command.
		/// </summary>
		/// <returns>Large image for the Show More Buttons popup menu command.</returns>
		protected internal virtual drawing.Image GetShowMoreButtonsItemImage()
		{
			return null;
		}

		/// <summary>
		/// Gets the image for the Show Fewer Buttons popup menu command.
		/// </summary>
		/// <returns>Large image for the Show Fewer Buttons popup menu command.</returns>
		protected internal virtual drawing.Image GetShowFewerButtonsItemImage()
		{
			return null;
		}

		/// <summary>
		/// Gets the image for the Add or Remove Buttons popup menu command.
		/// </summary>
		/// <returns>Large image for the Add or Remove Buttons popup menu command.</returns>
		protected internal virtual drawing.Image GetAddOrRemoveButtonsItemImage()
		{
			return null;
		}

		/// <summary>
		/// Gets the text label for the Show More Buttons popup menu command.
		/// </summary>
		/// <returns>Text label for the Show More Buttons popup menu command.</returns>
		protected internal virtual string GetShowMoreButtonsItemLabel()
		{
			return Strings.ShowMoreButtonsItemText;
		}

		/// <summary>
		/// Gets the text label for the Show Fewer Buttons popup menu command.
		/// </summary>
		/// <returns>Text label for the Show Fewer Buttons popup menu command.</returns>
		protected internal virtual string GetShowFewerButtonsItemLabel()
		{
			return Strings.ShowFewerButtonsItemText;
		}

		/// <summary>
		/// Gets the text label for the Add or Remove Buttons popup menu command.
		/// </summary>
		/// <returns>Text label for the Add or Remove Buttons popup menu command.</returns>
		protected internal virtual string GetAddOrRemoveButtonsItemLabel()
		{
			return Strings.AddOrRemoveButtonsItemText;
		}

		#endregion // Outlook mode icon bar items

		#region ShowMoreButtonsItemEnabled

		bool showMoreButtonsItemEnabled = true;
		/// <summary>
		/// Gets or sets the boolean flag that determines if Show More Buttons item is visible.
		/// </summary>
		[Category( "Outlook Mode" )]
		[DefaultValue( true )]
		[Description( "Gets or sets the boolean flag that determines if Show More Buttons item is visible." )]
		public bool ShowMoreButtonsItemVisible
		{
			get
			{
				return this.showMoreButtonsItemEnabled;
			}
			set
			{
				if( this.showMoreButtonsItemEnabled == value )
					return;

				this.showMoreButtonsItemEnabled = value;
				if( this.showMoreButtonsItemVisibleChanged != null )
					this.showMoreButtonsItemVisibleChanged( this, EventArgs.Empty );
			}
		}

		EventHandler showMoreButtonsItemVisibleChanged;
		/// <summary>
		/// Occurs when ShowMoreButtonsItemVisible property value changes.
		/// </summary>
		[Category( "Behavior" )]
		[Description( "Occurs when ShowMoreButtonsItemVisible property value changes." )]
		public event EventHandler ShowMoreButtonsItemVisibleChanged
		{
			add
			{
				this.showMoreButtonsItemVisibleChanged += value;
			}
			remove
			{
				this.showMoreButtonsItemVisibleChanged -= value;
			}
		}

		#endregion // ShowMoreButtonsItemEnabled

		#region ShowFewerButtonsItemVisible

		bool showFewerButtonsItemVisible = true;
		/// <summary>
		/// Gets or sets the boolean flag that determines if Show Fewer Buttons item is visible.
		/// </summary>
		[DefaultValue( true )]
		[Description( "Gets or sets the boolean flag that determines if Show Fewer Buttons item is visible." )]
		[Category( "Outlook Mode" )]
		public bool ShowFewerButtonsItemVisible
		{
			get
			{
				return this.showFewerButtonsItemVisible;
			}
			set
			{
				if( this.showFewerButtonsItemVisible == value )
					return;

				this.showFewerButtonsItemVisible = value;
				if( this.showFewerButtonsItemVisibleChanged != null )
					this.showFewerButtonsItemVisibleChanged( this, EventArgs.Empty );
			}
		}

		EventHandler showFewerButtonsItemVisibleChanged;
		/// <summary>
		/// Occurs when ShowFewerButtonsItemVisible property value changes.
		/// </summary>
		[Category( "Behavior" )]
		[Description( "Occurs when ShowFewerButtonsItemVisible property value changes." )]
		public event EventHandler ShowFewerButtonsItemVisibleChanged
		{
			add
			{
				this.showFewerButtonsItemVisibleChanged += value;
			}
			remove
			{
				this.showFewerButtonsItemVisibleChanged -= value;
			}
		}

		#endregion // ShowFewerButtonsItemVisible

		#region AddOrRemoveButtonsItemVisible

		bool addOrRemoveButtonsItemVisible = true;
		/// <summary>
		/// Gets or sets the boolean flag that determines if Add or Remove Buttons item is visible.
		/// </summary>
		[DefaultValue( true )]
		[Description( "Gets or sets the boolean flag that determines if Add or Remove Buttons item is visible." )]
		[Category( "Outlook Mode" )]
		public bool AddOrRemoveButtonsItemVisible
		{
			get
			{
				return this.addOrRemoveButtonsItemVisible;
			}
			set
			{
				if( this.addOrRemoveButtonsItemVisible == value )
					return;

				this.addOrRemoveButtonsItemVisible = value;
				if( this.addOrRemoveButtonsItemVisibleChanged != null )
					this.addOrRemoveButtonsItemVisibleChanged( this, EventArgs.Empty );
			}
		}

		EventHandler addOrRemoveButtonsItemVisibleChanged;
		/// <summary>
		/// Occurs when AddOrRemoveButtonsItemVisible property value changes.
		/// </summary>
		[Category( "Behavior" )]
		[Description( "Occurs when AddOrRemoveButtonsItemVisible property value changes." )]
		public event EventHandler AddOrRemoveButtonsItemVisibleChanged
		{
			add
			{
				this.addOrRemoveButtonsItemVisibleChanged += value;
			}
			remove
			{
				this.addOrRemoveButtonsItemVisibleChanged -= value;
			}
		}

		#endregion // AddOrRemoveButtonsItemVisible

		#region AddCustomOutlookMenuItems

		/// <summary>
		/// Applies any settings to the popup menu for the Outlook mode icon bar, including adding custom menu items.
		/// </summary>
		/// <param name="popupMenu">Current instance of the popup menu.</param>
		protected internal virtual void AddCustomOutlookMenuItems( PopupMenu popupMenu )
		{
		}

		#endregion // AddCustomOutlookMenuItems

		#region ReflectShowMoreButtonsPopupMenuButtonClick

		/// <summary>
		/// Applies any settings after the Show More Buttons popup menu item is clicked.
		/// </summary>
		protected internal virtual void ReflectShowMoreButtonsPopupMenuButtonClick()
		{
			// The value stays within 0..VisibleGroupCount. The setter throws above
			// VisibleGroupCount, so this check keeps the menu command from raising an exception.
			if( this.VisibleOutlookGroupHeadersCount + 1 <= VisibleGroupCount )
				this.VisibleOutlookGroupHeadersCount++;
		}

		#endregion // ReflectShowMoreButtonsPopupMenuButtonClick

		#region ReflectShowFewerButtonsPopupMenuButtonClick

		/// <summary>
		/// Applies any settings after the Show Fewer Buttons popup menu item is clicked.
		/// </summary>
		protected internal virtual void ReflectShowFewerButtonsPopupMenuButtonClick()
		{
			if( this.VisibleOutlookGroupHeadersCount - 1 >= 0 )
				this.VisibleOutlookGroupHeadersCount--;
		}

		#endregion // ReflectShowFewerButtonsPopupMenuButtonClick

		#region ShouldCreateHandle

		/// <summary>
		/// Specifies whether the control's handle is to be created.
		/// </summary>
		/// <remarks>
		/// Since we're a container for other controls and always will be, we create our
		/// handle always.
		/// </remarks>
		public override bool ShouldCreateHandle
		{
			get { return true; }
		}

		#endregion // ShouldCreateHandle

		#region OnPaintChildren

		/// <summary>
		/// Paints child controls.
		/// </summary>
		/// <param name="e">Event arguments.</param>
		protected override void OnPaintChildren( System.Windows.Forms.PaintEventArgs e )
		{
			// Clips child painting to DisplayRectangle, which is the client area minus the skin
			// border, so children do not paint over the border. The helper is disposed even when
			// painting throws, which restores the clip.
			GraphicsAndDcClipHelper helper = new GraphicsAndDcClipHelper( this, e.Graphics, this.DisplayRectangle, true );
			try
			{
				base.OnPaintChildren( e );
			}
			finally 
			{
				( (IDisposable)helper ).Dispose();
			}
		}

		#endregion // OnPaintChildren

		#region PaintManager

		/// <summary>
		/// Gets the paint manager for this instance of the control.
		/// </summary>
		[Browsable( false )]
		public virtual new IGroupedNavigationBarPaintManager PaintManager
		{
			get { return (IGroupedNavigationBarPaintManager)base.PaintManager; }
		}

		/// <summary>
		/// Called to obtain the paint manager.
		/// </summary>
		/// <remarks>
		/// Instantiates the paint manager interface.
		/// </remarks>
		/// <returns>Paint manager.</returns>
		protected override IPaintManager GetPaintManager()
		{
			return NavigationBarPaintManagerFactory.GroupedNavigationBarPaintManager;
		}

		#endregion // PaintManager

		#region DisplayOnlySmallImagesInOutlookIconBar

		bool displayOnlySmallImagesInOutlookIconBar = true;
		/// <summary>
		/// Gets or sets the boolean flag that determines if only the small images should be displayed in the outlook icon bar.
		/// </summary>
		[DefaultValue( true )]
		[Category( "Outlook Mode" )]
		[Description( "Gets or sets the boolean flag that determines if only the small images should be displayed in the outlook icon bar." )]
		public bool DisplayOnlySmallImagesInOutlookIconBar
		{
			get
			{
				return this.displayOnlySmallImagesInOutlookIconBar;
			}
			set
			{
				if( this.displayOnlySmallImagesInOutlookIconBar == value )
					return;

				this.displayOnlySmallImagesInOutlookIconBar = value;

				if( this.BehaviorMode == GroupedNavigationBarBehaviorMode.Outlook )
				{
					this.outlookIconBar.PerformLayout();
					UpdateVerticalScrollBar();
					PerformLayout();
				}
			}
		}

		#endregion // DisplayOnlySmallImagesInOutlookIconBar

		#region ItemActionMode

		GroupedNavigationBarItemActionMode itemActionMode = GroupedNavigationBarItemActionMode.RadioSelection;
		/// <summary>
		/// Gets or sets the item action mode.
		/// </summary>
		[Category( "Behavior" )]
		[DefaultValue( GroupedNavigationBarItemActionMode.RadioSelection )]
		[Description( "Gets or sets the item action mode." )]
		public GroupedNavigationBarItemActionMode ItemActionMode
		{
			get
			{
				return this.itemActionMode;
			}
			set
			{
				if( this.itemActionMode == value )
					return;

				this.itemActionMode = value;
				this.Invalidate( this.ContentRectangle );
			}
		}

		#endregion // ItemActionMode

		#region NeedToDisplayExpandButton

		/// <summary>
		/// Determines if an expand button should be displayed for the specified group.
		/// </summary>
		/// <param name="group">Group.</param>
		/// <exception cref="ApplicationException">Group is not in Groups collection.</exception>
		/// <returns>The return value specifies whether an expand button need to be displayed.</returns>
		public virtual bool NeedToDisplayExpandButton( NavigationBarGroup group )
		{
			if( !this.Groups.Contains( group ) )
				throw new ApplicationException( "Group is not in Groups collection." );

			// Expand buttons are shown only in Normal mode, and only when
			// GroupExpandButtonsVisible is set. The group must belong to Groups or the method
			// throws.
			return ( this.BehaviorMode != GroupedNavigationBarBehaviorMode.Normal || !this.GroupExpandButtonsVisible ) ? false : true;
		}

		#endregion // NeedToDisplayExpandButton

		#region VScrollBar_ValueChanged

		/// <summary>
		/// Scrolling in Normal mode moves existing children by the change in value instead of
		/// running a full layout. Example: Value going from 40 to 76 gives deltaY = -36, so
		/// everything moves up 36 pixels.
		/// </summary>
		void VScrollBar_ValueChanged( object sender, ScrollBarValueChangedEventArgs e )
		{
			if( this.suppressScrollBarValueChangedMethodCall )
				return;
			int deltaY = -( this.VScrollBar.Value - e.OldValue );

			this.normalModeContentContainer.SuspendLayout();
			try
			{
				foreach( NavigationBarGroupHeader groupHeader in this.groupHeadersList )
				{
					Rectangle headerBounds = groupHeader.Bounds;
					// Children with empty size were taken out of layout on purpose and are left
					// where they are. MoveRectangleOutOfScreen and Rectangle.Empty are the two
					// ways layout hides them.
					if( headerBounds.Size != System.Drawing.Size.Empty )
					{
						headerBounds.Y += deltaY;
						groupHeader.SuspendLayout();
						try
						{
							groupHeader.Bounds = headerBounds;
						}
						finally
						{
							groupHeader.ResumeLayout( false );
						}
					}

					forms.Control groupContent = groupHeader.Group.ContentControl;
					NavigationBarGroupHeaderUpperBorderLine upperBorder = this.GetUpperBorderByGroup( groupHeader.Group );
					Rectangle upperBorderBounds = upperBorder.Bounds;
					if( upperBorderBounds.Size != System.Drawing.Size.Empty )
					{
						upperBorderBounds.Y += deltaY;
						upperBorder.SuspendLayout();
						try
						{
							upperBorder.Bounds = upperBorderBounds;
						}
						finally 
						{
							upperBorder.ResumeLayout( false );
						}
					}

					if( groupContent != null )
					{
						Rectangle groupContentBounds = groupContent.Bounds;
						if( groupContentBounds.Size != System.Drawing.Size.Empty )
						{
							groupContentBounds.Y += deltaY;
							groupContent.SuspendLayout();
							try
							{
								groupContent.Bounds = groupContentBounds;
							}
							finally 
							{
								groupContent.ResumeLayout( false );
							}
						}
					}
				}
			}
			finally 
			{
				this.normalModeContentContainer.ResumeLayout( false );
			}
			// Refresh repaints synchronously, so the moved children and the background are redrawn
			// together while scrolling.
			this.Refresh();
		}

		#endregion // VScrollBar_ValueChanged

		#region Minimized

		bool minimizeControl;
		/// <summary>
		/// Gets or sets the boolean flag that determines if the control is minimized in Outlook mode.
		/// </summary>
		[DefaultValue( false )]
		[Category( "Behavior" )]
		[Description( "Gets or sets the boolean flag that determines if the control is minimized in Outlook mode." )]
		public bool Minimized
		{
			get
			{
				return this.minimizeControl;
			}
			set
			{
				if( this.minimizeControl == value )
					return;

				// Minimized is only honored in Outlook mode; in other modes setting it is silently
				// ignored. For this reason the BehaviorMode setter clears it before leaving
				// Outlook mode.
				if( this.BehaviorMode != GroupedNavigationBarBehaviorMode.Outlook )
					return;

				this.minimizeControl = value;

				// The minimized control sizes itself to its preferred size; see
				// GetPreferredSizeOutlook.
				this.AutoSize = this.minimizeControl;

				UpdateVerticalScrollBar();

				// This flag is true only during the layout pass caused by minimizing or restoring.
				// Other code reads it through internalMinimizationInProgress to tell that pass
				// apart from user clicks on icon bar buttons.
				this.allowInvokingOutlookModeIconBarButtonClick = true;
				try
				{
					PerformLayout();
				}
				finally
				{
					this.allowInvokingOutlookModeIconBarButtonClick = false;
				}

				OnMinimizedChanged();
				if( this.minimizedChanged != null )
					this.minimizedChanged( this, EventArgs.Empty );
			}
		}

		internal bool internalMinimizationInProgress
		{
			get
			{
				return allowInvokingOutlookModeIconBarButtonClick;
			}
		}

		/// <summary>
		/// Raises the MinimizedChanged event.
		/// </summary>
		protected virtual void OnMinimizedChanged()
		{
		}

		EventHandler minimizedChanged;
		/// <summary>
		/// Occurs when Minimized property value changes.
		/// </summary>
		[Category( "Behavior" )]
		[Description( "Occurs when Minimized property value changes." )]
		public event EventHandler MinimizedChanged
		{
			add
			{
				this.minimizedChanged += value;
			}
			remove
			{
				this.minimizedChanged -= value;
			}
		}

		#endregion // Minimized

		#region BehaviorMode

		GroupedNavigationBarBehaviorMode behaviorMode;
		/// <summary>
		/// Gets or sets the behavior mode for the control.
		/// </summary>
		[Category( "Behavior" )]
		[DefaultValue( GroupedNavigationBarBehaviorMode.Normal )]
		[Description( "Gets or sets the behavior mode for the control." )]
		public GroupedNavigationBarBehaviorMode BehaviorMode
		{
			get
			{
				return this.behaviorMode;
			}
			set
			{
				if( this.behaviorMode == value )
					return;

				this.SuspendLayout();
				try
				{
					GroupedNavigationBarBehaviorMode oldMode = this.behaviorMode;
					// Minimized must be cleared while the mode is still Outlook. Once the mode
					// changes, the Minimized setter ignores the request.
					if( oldMode == GroupedNavigationBarBehaviorMode.Outlook && this.Minimized )
						this.Minimized = false;

					this.behaviorMode = value;
					// Leaving Normal mode: headers, borders and contents move from the normal-mode
					// container to the control itself. Content heights are recorded first, because
					// Accordion and Outlook layouts will resize the controls.
					if( oldMode == GroupedNavigationBarBehaviorMode.Normal )
					{
						foreach( NavigationBarGroupHeader groupHeader in groupHeadersList )
							this.Controls.Add( groupHeader );

						foreach( NavigationBarGroupHeaderUpperBorderLine upperBorder in groupHeadersUpperBorderList )
						{
							this.Controls.Add( upperBorder );
							upperBorder.Bounds = Rectangle.Empty;
						}

						foreach( NavigationBarGroup group in this.groups )
						{
							forms.Control groupContent = this.GetContentControlByGroup( group );
							if( groupContent != null )
							{
								AddContentControlHeight( groupContent );
								this.Controls.Add( groupContent );
							}
						}
					}

					// Entering Normal mode: everything moves back into the container, and recorded
					// content heights are restored so GetGroupContentControlSize sees the sizes
					// the controls had before.
					if( this.behaviorMode == GroupedNavigationBarBehaviorMode.Normal )
					{
						this.normalModeContentContainer.SuspendLayout();
						try
						{
							foreach( NavigationBarGroupHeader groupHeader in groupHeadersList )
								this.normalModeContentContainer.Controls.Add( groupHeader );

							foreach( NavigationBarGroupHeaderUpperBorderLine groupHeaderUpperBorder in groupHeadersUpperBorderList )
							{
								this.normalModeContentContainer.Controls.Add( groupHeaderUpperBorder );
								groupHeaderUpperBorder.Bounds = Rectangle.Empty;
							}

							foreach( NavigationBarGroup group in this.groups )
							{
								forms.Control groupContent = this.GetContentControlByGroup( group );
								if( groupContent != null )
								{
									this.normalModeContentContainer.Controls.Add( groupContent );
									int? height = GetContentControlHeight( groupContent );
									if( height.HasValue )
										groupContent.Height = height.Value;
								}
							}
						}
						finally 
						{
							this.normalModeContentContainer.ResumeLayout( true );
						}
					}

					// Outlook mode needs the icon bar buttons and menus rebuilt from the current
					// groups. Other modes must never be left minimized.
					if( this.behaviorMode == GroupedNavigationBarBehaviorMode.Outlook )
						RecreateOutlookModeUiItems();
					else
					{
						if( this.Minimized )
							this.Minimized = false;
					}

					foreach( NavigationBarGroup group in this.Groups )
						UpdateVisibilityForGroupContent( group );
					// Expansion rules are applied again after the switch. In Outlook mode
					// AllowCollapseAllGroups reads false, and ExpandedGroupCount counts
					// differently in Normal mode than in the other modes.
					EnsureOnlyOneGroupCanBeExpanded_VerifyExpandedGroupCount();
					EnsureOnlyOneGroupCanBeExpanded();
				}
				finally
				{
					this.ResumeLayout( true );
				}
				// Caption layout, scroll bar, headers and painting are refreshed after layout
				// resumes, so they see the final hosting and the final mode.
				this.caption.PerformLayout();
				ReflectGroupPreferredSizeChanged();
				RefreshHeaders();
				this.Invalidate();
				OnBehaviorChanged();
				if( this.behaviorModeChanged != null )
					this.behaviorModeChanged( this, EventArgs.Empty );
			}
		}

		#endregion // BehaviorMode

		#region GroupHeaderImageMode

		GroupedNavigationBarGroupHeaderImageMode groupHeaderImageMode = GroupedNavigationBarGroupHeaderImageMode.SmallImages;
		/// <summary>
		/// Gets or sets the group header image mode.
		/// </summary>
		[Category( "Appearance" )]
		[DefaultValue( GroupedNavigationBarGroupHeaderImageMode.SmallImages )]
		[Description( "Gets or sets the group header image mode." )]
		public GroupedNavigationBarGroupHeaderImageMode GroupHeaderImageMode
		{
			get
			{
				return this.groupHeaderImageMode;
			}
			set
			{
				if( this.groupHeaderImageMode == value )
					return;

				this.groupHeaderImageMode = value;
				ReflectGroupPreferredSizeChanged();
				Invalidate();
			}
		}

		#endregion // GroupHeadersMode

		#region OnBehaviorModeChanged / BehaviorModeChanged

		/// <summary>
		/// Raises the BehaviorModeChanged event.
		/// </summary>
		protected virtual void OnBehaviorChanged()
		{
		}

		EventHandler behaviorModeChanged;
		/// <summary>
		/// Occurs when the BehaviorMode property value changes.
		/// </summary>
		[Category( "Behavior" )]
		[Description( "Occurs when the BehaviorMode property value changes." )]
		public event EventHandler BehaviorModeChanged
		{
			add
			{
				this.behaviorModeChanged += value;
			}
			remove
			{
				this.behaviorModeChanged -= value;
			}
		}

		#endregion // OnBehaviorModeChanged / BehaviorModeChanged

		#region ReflectGroupPreferredSizeChanged

		bool suppressReflectGroupPreferredSizeChanged;
		/// <summary>
		/// Updates the vertical scroll bar and performs layout of the child controls to reflect the current group sizes.
		/// </summary>
		/// <remarks>
		/// <para>This is a public method to allow app developers to handle complex scenarios with multiple control's properties changed at once.</para>
		/// <para>It is required only when child control layout takes place, not on properties like BorderVisible etc.</para>
		/// </remarks>
		public void ReflectGroupPreferredSizeChanged()
		{
			// Suppressed while base.OnVisibleChanged runs. OnVisibleChanged then performs the
			// update once itself.
			if( this.suppressReflectGroupPreferredSizeChanged )
				return;

			UpdateVerticalScrollBar();
			PerformLayout();
		}

		#endregion // ReflectGroupPreferredSizeChanged

		#region UpdateVerticalScrollBar

		/// <summary>
		/// Reflects the position of the embedded vertical scroll bar by the ScrollBarParams. 
		/// </summary>
		public void UpdateVerticalScrollBar()
		{
			// Skipped between BeginInit and EndInit, because groups and properties may be only
			// partly loaded.
			if( this.Initializing )
				return;

			// Only Normal mode scrolls the whole control. Other modes size content to fit and keep
			// the scroll bar hidden.
			if( this.BehaviorMode != GroupedNavigationBarBehaviorMode.Normal )
			{
				this.vScrollBarVisible = false;
				return;
			}

			int contentHeight = GetExpandedContentsHeight();
			Rectangle contentRectangle = this.ContentRectangle;
			if( contentHeight > contentRectangle.Height )
			{
				this.VScrollBar.Maximum = contentHeight;
				this.VScrollBar.SmallChange = 12;
				// LargeChange equals the viewport height, so Maximum - LargeChange is the largest
				// value that still fills the view.
				this.VScrollBar.LargeChange = this.ContentRectangle.Height;

				// When the bar first appears, ContentRectangle loses the scroll bar width. Items
				// may wrap differently, so the content height is measured again and the value
				// restarts at 0.
				bool valueChanged = !this.vScrollBarVisible;
				this.vScrollBarVisible = true;
				if( valueChanged )
				{
					this.VScrollBar.Value = 0;
					contentHeight = GetExpandedContentsHeight();
					this.VScrollBar.Maximum = contentHeight;
					PerformLayout();
				}
			}
			else
				this.vScrollBarVisible = false;
		}

		/// <summary>
		/// Gets the height of all visible groups with their expanded contents.
		/// </summary>
		/// <exception cref="ApplicationException">
		/// This function doesnt work in Accordion and Outlook integrated modes.
		/// </exception>
		/// <returns>Height of all visible groups with their expanded contents.</returns>
		int GetExpandedContentsHeight()
		{
			// Relies on the per-group heights that only the Normal layout uses.
			if( this.BehaviorMode != GroupedNavigationBarBehaviorMode.Normal )
				throw new ApplicationException( "This function doesnt work in Accordion and Outlook integrated modes." );

			int contentHeight = 0;
			int upperBorderHeight = this.PaintManager.MeasureGroupHeaderUpperBorderLineHeight( this );
			bool needToAddUpperBorderHeight = false;
			// An upper border line is counted only before a group that follows an expanded group.
			// Example: headers of 25 with a border of 1, where only the first group is expanded
			// with 100 of content, gives 25+100 + 1+25 + 25 = 176.
			foreach( NavigationBarGroup group in this.visibleGroups )
			{
				if( needToAddUpperBorderHeight )
					contentHeight += upperBorderHeight;
				contentHeight += GetHeightForGroup( group );
				needToAddUpperBorderHeight = group.Expanded;
			}

			return contentHeight;
		}

		/// <summary>
		/// Gets the size of the content control for the group passed in, depending on the group Content Size Mode.
		/// </summary>
		/// <param name="group">Group to return content control size for.</param>
		/// <returns>Group contents size.</returns>
		public virtual Size GetGroupContentControlSize( NavigationBarGroup group )
		{
			forms.Control content = group.ContentControl;
			if( content == null )
				return Size.Empty;

			// Auto uses PreferredSize only for item containers; other controls keep their current
			// Size. UsePreferredSize measures against the content width with no height limit. Any
			// other value throws.
			switch( group.ContentSizeMode )
			{
				case NavigationBarGroupContentSizeMode.Auto:
					return ( content is NavigationBarGroupItemsContainer ) ? content.PreferredSize : content.Size;
				case NavigationBarGroupContentSizeMode.UsePreferredSize:
					return content.GetPreferredSize( new Size( this.ContentRectangle.Width, 0 ) );
				case NavigationBarGroupContentSizeMode.UseSize:
					return content.Size;
				default:
					throw new ApplicationException();
			}
		}

		int GetHeightForGroup( NavigationBarGroup group )
		{
			// Hidden groups take no height. Collapsed groups or groups without content contribute
			// only their header.
			if( !group.Visible )
				return 0;

			NavigationBarGroupHeader groupHeader = this.GetHeaderByGroup( group );
			Size size = groupHeader.PreferredSize;
			int result = size.Height;

			forms.Control contentControl = group.ContentControl;
			if( contentControl != null && group.Expanded )
			{
				size = this.GetGroupContentControlSize( group );
				result += size.Height;
			}
			return result;
		}

		NavigationBarGroupHeader GetHeaderByGroup( NavigationBarGroup group )
		{
			if( group == null )
				return null;

			return groupsAndHeadersDictionary[ group ];
		}

		/// <summary>
		/// Gets the content control for the specified group.
		/// </summary>
		/// <param name="group">Group.</param>
		/// <returns>Content control.</returns>
		public forms.Control GetContentControlByGroup( NavigationBarGroup group )
		{
			if( group == null )
				return null;

			return groupsAndContentControlsDictionary[ group ];
		}

		/// <summary>
		/// Gets the group associated with the content control passed in.
		/// </summary>
		/// <param name="control">Control.</param>
		/// <returns>Group associated with the content control.</returns>
		public NavigationBarGroup GetGroupByContentControl( forms.Control control )
		{
			if( control == null )
				return null;

			// Linear reverse lookup. If several groups share the same content control, the first
			// entry found is returned.
			foreach( KeyValuePair<NavigationBarGroup, forms.Control> controlAndGroup in groupsAndContentControlsDictionary )
			{
				if( controlAndGroup.Value == control )
					return controlAndGroup.Key;
			}
			return null;
		}

		#endregion // UpdateVerticalScrollBar

		#region AllowCollapseAllGroups

		bool allowCollapseAllGroups = true;
		/// <summary>
		/// Gets or sets the boolean flag that determines if the control shouldnt allow the user to collapse the last expanded group.
		/// </summary>
		[Category( "Behavior" )]
		[DefaultValue( true )]
		[Description( "Gets or sets the boolean flag that determines if the control shouldnt allow the user to collapse the last expanded group." )]
		public bool AllowCollapseAllGroups
		{
			get
			{
				// Outlook mode always reports false, so one group always stays expanded there,
				// whatever value is stored.
				if( this.BehaviorMode == GroupedNavigationBarBehaviorMode.Outlook )
					return false;
				return this.allowCollapseAllGroups;
			}
			set
			{
				if( this.allowCollapseAllGroups == value )
					return;

				this.allowCollapseAllGroups = value;
				// Turning the option off while no group is expanded immediately expands the first
				// visible group.
				if( !this.allowCollapseAllGroups && ExpandedGroupCount == 0 )
					ExpandFirstVisibleGroup();
			}
		}

		#endregion // AllowCollapseAllGroups

		#region OnlyOneGroupCanBeExpanded

		bool onlyOneGroupCanBeExpanded = false;
		/// <summary>
		/// Gets or sets the boolean flag that determines if only one group can be expanded at a time.
		/// </summary>
		[Category( "Behavior" )]
		[DefaultValue( false )]
		[Description( "Gets or sets the boolean flag that determines if only one group can be expanded at a time." )]
		public bool OnlyOneGroupCanBeExpanded
		{
			get
			{
				return this.onlyOneGroupCanBeExpanded;
			}
			set
			{
				if( this.onlyOneGroupCanBeExpanded == value )
					return;

				this.onlyOneGroupCanBeExpanded = value;
				if( this.onlyOneGroupCanBeExpanded )
					EnsureOnlyOneGroupCanBeExpanded();
			}
		}

		void EnsureOnlyOneGroupCanBeExpanded()
		{
			if( !this.OnlyOneGroupCanBeExpanded )
				return;

			if( this.ExpandedGroupCount <= 1 )
				return;

			// The first expanded group in visible order is kept, and every later one is collapsed.
			// Hidden groups are not checked.
			bool added = false;
			foreach( NavigationBarGroup group in visibleGroups )
			{
				if( group.Expanded )
				{
					if( !added )
						added = true;
					else
						group.Expanded = false;
				}
			}
		}

		#endregion // OnlyOneGroupCanBeExpanded

		#region ExpandedGroupCount

		/// <summary>
		/// Expands the first not hidden group.
		/// </summary>
		public void ExpandFirstVisibleGroup()
		{
			// Does nothing when no group is visible.
			if( visibleGroups.Count > 0 )
				visibleGroups[ 0 ].Expanded = true;
		}

		/// <summary>
		/// Gets the number of expanded groups.
		/// </summary>
		[Browsable( false )]
		protected internal int ExpandedGroupCount
		{
			get
			{
				// In Accordion and Outlook modes, expansion is held in the single ExpandedGroup,
				// which counts only while that group is visible. In Normal mode, each visible
				// group's own Expanded flag is counted.
				if( this.BehaviorMode == GroupedNavigationBarBehaviorMode.Accordion || this.BehaviorMode == GroupedNavigationBarBehaviorMode.Outlook )
				{
					var expandedGroup = this.ExpandedGroup;
					if( expandedGroup != null && expandedGroup.Visible )
						return 1;
					else
						return 0;
				}
				else
				{
					int count = 0;
					foreach( NavigationBarGroup navigationBarGroup in visibleGroups )
					{
						if( navigationBarGroup.Expanded )
							count++;
					}
					return count;
				}
			}
		}

		#endregion // ExpandedGroupCount

		#region Groups_Changed

		NavigationBarGroupHeaderUpperBorderLine GetUpperBorderByGroup( NavigationBarGroup group )
		{
			return groupsAndHUBL_Dictionary[ group ];
		}

		void Groups_Changed( object sender, CollectionWithEventsChangedEventArgs<NavigationBarGroup> e )
		{
			// New group parts go into whichever host the current mode uses. The BehaviorMode
			// setter moves existing parts when the mode changes.
			Control container;
			if( this.BehaviorMode == GroupedNavigationBarBehaviorMode.Normal )
				container = this.normalModeContentContainer;
			else
				container = this;
			container.SuspendLayout();
			try
			{
				switch( e.Action )
				{
					// The group must be linked to this bar before its header is created. The
					// header and later layout read state through the group.
					case CollectionWithEventsChangedAction.InsertComplete:
						e.Element.GroupedNavigationBar = this;
						NavigationBarGroupHeader groupHeader = new NavigationBarGroupHeader( e.Element );
						this.groupHeadersList.Add( groupHeader );
						this.groupsAndHeadersDictionary.Add( e.Element, groupHeader );
						container.Controls.Add( groupHeader );

						NavigationBarGroupHeaderUpperBorderLine groupUpperBorder = new NavigationBarGroupHeaderUpperBorderLine( this );
						this.groupHeadersUpperBorderList.Add( groupUpperBorder );
						this.groupsAndHUBL_Dictionary.Add( e.Element, groupUpperBorder );
						container.Controls.Add( groupUpperBorder );

						// Heights are recorded only outside Normal mode, matching what the
						// BehaviorMode setter does when it leaves Normal mode.
						if( e.Element.ContentControl != null && this.BehaviorMode != GroupedNavigationBarBehaviorMode.Normal )
							AddContentControlHeight( e.Element.ContentControl );

						if( e.Element.ContentControl != null && !container.Controls.Contains( e.Element.ContentControl ) )
							container.Controls.Add( e.Element.ContentControl );
						// The entry is added even when ContentControl is null.
						// GetContentControlByGroup uses the indexer and throws for groups that
						// have no entry.
						this.groupsAndContentControlsDictionary.Add( e.Element, e.Element.ContentControl );

						// These handlers are removed again on removal and on clear. If they
						// stayed, removed groups would keep driving this control.
						e.Element.ContentControlChanged += Group_ContentControlChanged;
						e.Element.ExpandedChanged += Group_ExpandedChanged;
						e.Element.VisibleChanged += Group_VisibleChanged;
						break;
					case CollectionWithEventsChangedAction.RemovedComplete:
						groupHeader = GetHeaderByGroup( e.Element );
						this.groupHeadersList.Remove( groupHeader );
						this.groupsAndHeadersDictionary.Remove( e.Element );
						container.Controls.Remove( groupHeader );

						groupUpperBorder = GetUpperBorderByGroup( e.Element );
						this.groupHeadersUpperBorderList.Remove( groupUpperBorder );
						this.groupsAndHUBL_Dictionary.Remove( e.Element );
						container.Controls.Remove( groupUpperBorder );

						if( e.Element.ContentControl != null )
							RemoveContentControlHeight( e.Element.ContentControl );

						if( container.Controls.Contains( e.Element.ContentControl ) )
							container.Controls.Remove( e.Element.ContentControl );
						this.groupsAndContentControlsDictionary.Remove( e.Element );

						e.Element.ContentControlChanged -= Group_ContentControlChanged;
						e.Element.ExpandedChanged -= Group_ExpandedChanged;
						e.Element.VisibleChanged -= Group_VisibleChanged;
						break;
					case CollectionWithEventsChangedAction.ClearComplete:
						// Headers are disposed here, but the upper border lines are only removed
						// from their host.
						foreach( NavigationBarGroupHeader gh in this.groupHeadersList )
						{
							forms.Control contentControl = gh.Group.ContentControl;
							if( container.Controls.Contains( contentControl ) )
								container.Controls.Remove( contentControl );

							if( contentControl != null )
								RemoveContentControlHeight( contentControl );

							gh.Group.ContentControlChanged -= Group_ContentControlChanged;
							gh.Group.ExpandedChanged -= Group_ExpandedChanged;
							gh.Group.VisibleChanged -= Group_VisibleChanged;
							gh.Dispose();

							container.Controls.Remove( gh );
							container.Controls.Remove( this.GetUpperBorderByGroup( gh.Group ) );
						}
						this.groupsAndHeadersDictionary.Clear();
						this.groupsAndContentControlsDictionary.Clear();
						this.groupHeadersList.Clear();
						this.groupHeadersUpperBorderList.Clear();
						this.groupsAndHUBL_Dictionary.Clear();
						break;
				}
			}
			finally
			{
				container.ResumeLayout( false );
			}

			// The visible-group list is rebuilt before any expansion rules or Outlook items are
			// applied, because they all read visibleGroups.
			UpdateVisibilityData();
			if( this.BehaviorMode == GroupedNavigationBarBehaviorMode.Outlook )
				RecreateOutlookModeUiItems();
			EnsureOnlyOneGroupCanBeExpanded_VerifyExpandedGroupCount();
			EnsureOnlyOneGroupCanBeExpanded();
			ReflectGroupPreferredSizeChanged();
		}

		void RecreateOutlookModeUiItems()
		{
			this.outlookIconBar.RecreateGroupHeaderButtons();
			this.outlookIconBar.DropDown.RebuildPopupMenu( false );
			this.outlookIconBar.DropDown.RebuildShowOrHideButtonsPopupMenu();
		} 

		/// <summary>
		/// The visible list must be rebuilt first. This also clamps VisibleOutlookGroupHeadersCount
		/// when the number of visible groups drops.
		/// </summary>
		void Group_VisibleChanged( object sender, EventArgs e )
		{
			UpdateVisibilityData();

			NavigationBarGroup group = (NavigationBarGroup)sender;
			if( group.ContentControl != null )
				group.ContentControl.Visible = group.Expanded && group.Visible;
			if( this.BehaviorMode == GroupedNavigationBarBehaviorMode.Outlook )
			{
				this.outlookIconBar.RecreateGroupHeaderButtons();
				this.outlookIconBar.DropDown.RebuildPopupMenu( false );
				this.outlookIconBar.DropDown.UpdateShowOrHideButtonsState();
			}
			EnsureOnlyOneGroupCanBeExpanded_VerifyExpandedGroupCount();
			ReflectGroupPreferredSizeChanged();

			OnGroupVisibilityChanged( group );
			if( this.GroupVisibilityChanged != null )
				this.GroupVisibilityChanged( this, new NavigationBarGroupEventArgs( group ) );
		}

		void EnsureOnlyOneGroupCanBeExpanded_VerifyExpandedGroupCount()
		{
			if( !this.AllowCollapseAllGroups && this.ExpandedGroupCount == 0 )
				ExpandFirstVisibleGroup();
		}

		#endregion // Groups_Changed

		#region ExpandedGroup

		NavigationBarGroup expandedGroup;
		/// <summary>
		/// Gets or sets the expanded group.
		/// </summary>
		/// <returns><see langword="null"/> if all groups are collapsed, otherwise the expanded group.</returns>
		/// <exception cref="InvalidOperationException">The behavior mode is set to Normal.</exception>
		[Category( "Behavior" )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		[Description( "Gets or sets the expanded group." )]
		public NavigationBarGroup ExpandedGroup
		{
			get
			{
				if( this.behaviorMode != GroupedNavigationBarBehaviorMode.Accordion && this.behaviorMode != GroupedNavigationBarBehaviorMode.Outlook )
					return null;
				return this.expandedGroup;
			}
			set
			{
				// Normal mode keeps expansion per group, so setting this property there throws.
				// Reading it there returns null.
				if( this.behaviorMode != GroupedNavigationBarBehaviorMode.Accordion && this.behaviorMode != GroupedNavigationBarBehaviorMode.Outlook )
					throw new InvalidOperationException( "Expanded group cannot be set in Normal behavior mode. Change behavior mode to Accordion or Outlook Integrated or set the group's Expanded property individually." );

				if( this.expandedGroup == value )
					return;

				// Collapsing everything is refused silently when it is not allowed, and in Outlook
				// mode it is never allowed.
				if( value == null && !this.AllowCollapseAllGroups )
					return;

				NavigationBarGroup oldValue = this.expandedGroup;
				this.expandedGroup = value;
				// Every group is notified, because each group's Expanded state is derived from
				// this single field.
				foreach( NavigationBarGroup group in groups )
				{
					group.OnExpandedChanged();
				}

				if( this.expandedGroup != null )
				{
					NavigationBarGroupItemsContainer cntrl = this.expandedGroup.ContentControl as NavigationBarGroupItemsContainer;
					// The newly expanded content starts scrolled to the top.
					if( cntrl != null )
						cntrl.ResetVerticalScrollBar();
				}

				PerformLayout();

				OnExpandedGroupChanged( oldValue );
				if( this.expandedGroupChanged != null )
					this.expandedGroupChanged( this, new PropertyChangedEventArgs<NavigationBarGroup>( oldValue ) );

				// GroupExpansionChanged fires for the group that collapsed and then for the one
				// that expanded, after ExpandedGroupChanged.
				if( oldValue != null )
					RaiseGroupExpansionChanged( oldValue );
				if( this.expandedGroup != null )
					RaiseGroupExpansionChanged( this.expandedGroup );
				Invalidate();
			}
		}

		void RemoveContentControlHeight( forms.Control control )
		{
			if( control == null )
				throw new ArgumentNullException( "control" );
			if( controlsAndHeightsDictionary.ContainsKey( control ) )
				controlsAndHeightsDictionary.Remove( control );
		}

		void AddContentControlHeight( forms.Control control )
		{
			if( control == null )
				throw new ArgumentNullException( "control" );
			// Overwrites any earlier entry, so the height recorded last wins.
			controlsAndHeightsDictionary[ control ] = control.Height;
		}

		int? GetContentControlHeight( forms.Control control )
		{
			if( control == null )
				throw new ArgumentNullException( "control" );
			int height;
			if( controlsAndHeightsDictionary.TryGetValue( control, out height ) )
				return height;
			else
				return null;
		}

		PropertyChangedEventHandler<NavigationBarGroup> expandedGroupChanged;
		/// <summary>
		/// Occurs when the expanded group changes.
		/// </summary>
		[Category( "Behavior" )]
		[Description( "Occurs when the expanded group changes." )]
		public event PropertyChangedEventHandler<NavigationBarGroup> ExpandedGroupChanged
		{
			add
			{
				this.expandedGroupChanged += value;
			}
			remove
			{
				this.expandedGroupChanged -= value;
			}
		}

		/// <summary>
		/// Raises the ExpandedGroupChanged event.
		/// </summary>
		/// <param name="oldValue">Previous value of the <see cref="ExpandedGroup"/> property.</param>
		protected virtual void OnExpandedGroupChanged( NavigationBarGroup oldValue )
		{
		}

		#endregion // ExpandedGroup

		#region GroupExpansionChanged

		EventHandler<NavigationBarGroupEventArgs> groupExpansionChanged;
		/// <summary>
		/// Occurs when a group expansion state changes.
		/// </summary>
		[Category( "Behavior" )]
		[Description( "Occurs when a group expansion state changes." )]
		public event EventHandler<NavigationBarGroupEventArgs> GroupExpansionChanged
		{
			add
			{
				this.groupExpansionChanged += value;
			}
			remove
			{
				this.groupExpansionChanged -= value;
			}
		}

		/// <summary>
		/// Raises the GroupExpansionChanged event.
		/// </summary>
		/// <param name="group">Group.</param>
		protected virtual void OnGroupExpansionChanged( NavigationBarGroup group )
		{
		}

		void Group_ExpandedChanged( object sender, EventArgs e )
		{
			NavigationBarGroup group = (NavigationBarGroup)sender;
			UpdateVisibilityForGroupContent( group );

			// In Normal mode each group's expansion changes the total height, so the scroll range
			// and layout are recomputed. Expanding a group collapses the others when only one may
			// be open.
			if( this.BehaviorMode == GroupedNavigationBarBehaviorMode.Normal )
			{
				ReflectGroupPreferredSizeChanged();
				RaiseGroupExpansionChanged( group );

				if( group.Expanded )
				{
					if( this.BehaviorMode == GroupedNavigationBarBehaviorMode.Normal && this.OnlyOneGroupCanBeExpanded )
					{
						foreach( NavigationBarGroup gr in this.visibleGroups )
						{
							if( gr.Expanded && gr != group )
								gr.Expanded = false;
						}
					}
				}

				// When this bar is nested inside another GroupedNavigationBar, the outer bar is
				// told so it can resize for the new height.
				GroupedNavigationBar gnb = this.Parent as GroupedNavigationBar;
				if( gnb != null )
					gnb.ReflectGroupPreferredSizeChanged();
			}
			Invalidate();
		}

		void UpdateVisibilityForGroupContent( NavigationBarGroup group )
		{
			if( group.ContentControl != null )
			{
				// Only in Normal mode is the content inside the container, which is the host whose
				// layout needs suspending while Visible changes.
				if( this.behaviorMode == GroupedNavigationBarBehaviorMode.Normal )
				{
					if( normalModeContentContainer != null )
						normalModeContentContainer.SuspendLayout();
					else
						this.SuspendLayout();
				}
				try
				{
					group.ContentControl.Visible = group.Expanded && group.Visible;
				}
				finally
				{
					if( this.behaviorMode == GroupedNavigationBarBehaviorMode.Normal )
					{
						if( normalModeContentContainer != null )
							normalModeContentContainer.ResumeLayout( false );
						else
							this.ResumeLayout( false );
					}
				}
			}
		}

		void RaiseGroupExpansionChanged( NavigationBarGroup group )
		{
			if( this.groupExpansionChanged != null )
				this.groupExpansionChanged( this, new NavigationBarGroupEventArgs( group ) );
			OnGroupExpansionChanged( group );
		}

		#endregion // GroupExpansionChanged

		#region DoNotExpandOrCollapseGroupsByUserActions

		bool doNotAllowExpandOrCollapseGroupsByUserActions = false;
		/// <summary>
		/// Gets or sets the boolean flag that determines if the usershould not be able to change expansion state of the groups.
		/// </summary>
		[Category( "Behavior" )]
		[DefaultValue( false )]
		[Description( "Gets or sets the boolean flag that determines if the usershould not be able to change expansion state of the groups." )]
		public bool DoNotExpandOrCollapseGroupsByUserActions
		{
			get
			{
				return this.doNotAllowExpandOrCollapseGroupsByUserActions;
			}
			set
			{
				if( this.doNotAllowExpandOrCollapseGroupsByUserActions == value )
					return;

				this.doNotAllowExpandOrCollapseGroupsByUserActions = value;
			}
		}

		#endregion // DoNotExpandOrCollapseGroupsByUserActions

		#region Group_ContentControlChanged

		void Group_ContentControlChanged( object sender, PropertyChangedEventArgs<forms.Control> e )
		{
			NavigationBarGroup group = (NavigationBarGroup)sender;
			// Remove and then Add replaces the dictionary entry for the group.
			this.groupsAndContentControlsDictionary.Remove( group );
			this.groupsAndContentControlsDictionary.Add( group, group.ContentControl );
			Control container;
			if( this.BehaviorMode == GroupedNavigationBarBehaviorMode.Normal )
				container = this.normalModeContentContainer;
			else
				container = this;
			// The old control leaves the current host and its recorded height is dropped. The new
			// control is added once, and its height is recorded only outside Normal mode.
			if( container.Controls.Contains( e.OldValue ) )
				container.Controls.Remove( e.OldValue );

			if( e.OldValue != null )
				this.RemoveContentControlHeight( e.OldValue );

			if( group.ContentControl != null && this.BehaviorMode != GroupedNavigationBarBehaviorMode.Normal )
				AddContentControlHeight( group.ContentControl );

			forms.Control cntrl = ( (NavigationBarGroup)sender ).ContentControl;
			if( !container.Controls.Contains( cntrl ) )
				container.Controls.Add( cntrl );

			this.UpdateVisibilityForGroupContent( group );
			this.UpdateVerticalScrollBar();
			this.PerformLayout();
			Invalidate();
		}

		#endregion // Group_ContentControlChanged

		#region ScaleChildren

		/// <summary>
		/// Gets the boolean flag that determines if children should be resized as a result of the scaling.
		/// </summary>
		protected override bool ScaleChildren
		{
			get
			{
				// Scaling is not passed on to children, because this control positions and sizes
				// them itself in layout.
				return false;
			}
		}

		#endregion // ScaleChildren

		#region EnsureGroupVisible

		/// <summary>
		/// Ensures that the specified group is visible.
		/// </summary>
		/// <param name="group">Group to ensure its visible.</param>
		/// <exception cref="InvalidOperationException">This function is allowed to be invoked only in Normal mode.</exception>
		/// <exception cref="ArgumentNullException">Group is null.</exception>
		public void EnsureGroupVisible( NavigationBarGroup group )
		{
			// Only Normal mode scrolls the whole control. Without a visible scroll bar everything
			// is already in view, so nothing happens, and a null group is not even checked in that
			// case.
			if( this.BehaviorMode != GroupedNavigationBarBehaviorMode.Normal )
				throw new InvalidOperationException( "This function is allowed to be invoked only in Normal mode." );

			if( this.vScrollBarVisible == false )
				return;

			if( group == null )
				throw new ArgumentNullException( "group" );

			try
			{
				NavigationBarGroupHeader groupHeader = GetHeaderByGroup( group );
				Rectangle contentRectangle = this.normalModeContentContainer.ClientRectangle;
				// Positions are read before any change. When content ends below the view, it
				// scrolls down, but never so far that the header leaves the top. The header gets
				// priority over the content's end.
				if( groupHeader.Top < contentRectangle.Top )
				{
					this.VScrollBar.Value += groupHeader.Top - contentRectangle.Top;
				}
				else
				{
					forms.Control content = group.ContentControl;
					int contentBottom = ( content == null ) ? groupHeader.Bottom : content.Bottom;
					if( contentBottom > contentRectangle.Bottom )
					{
						this.VScrollBar.Value += contentBottom - contentRectangle.Bottom;
						if( groupHeader.Top < contentRectangle.Top )
							this.VScrollBar.Value += groupHeader.Top - contentRectangle.Top;
					}
				}
			}
			finally
			{
				// The layout runs even when an exception occurs, so children follow whatever value
				// the scroll bar reached.
				PerformLayout();
			}
		}

		#endregion // EnsureGroupVisible

		#region EnsureItemVisible

		/// <summary>
		/// Ensures that the specified item is visible.
		/// </summary>
		/// <param name="item">Item.</param>
		/// <exception cref="InvalidOperationException">This function is allowed to be invoked only in Normal mode.</exception>
		/// <exception cref="ArgumentNullException">Item is null.</exception>
		/// <exception cref="ArgumentException">Item is not added to navigation bar.</exception>
		public void EnsureItemVisible( NavigationBarItem item )
		{
			if( this.BehaviorMode != GroupedNavigationBarBehaviorMode.Normal )
				throw new InvalidOperationException( "This function is allowed to be invoked only in Normal mode." );

			if( this.vScrollBarVisible == false )
				return;

			if( item == null )
				throw new ArgumentNullException( "item" );

			NavigationBarGroup group = ( item.ItemsContainer != null ) ? item.ItemsContainer.Group : null;
			if( group == null || !this.Groups.Contains( group ) )
				throw new ArgumentException( "The specified item must be added to any group in the navigation bar." );

			if( !group.Visible )
				return;

			try
			{
				NavigationBarGroupHeader groupHeader = GetHeaderByGroup( group );
				Rectangle contentRect = this.ContentRectangle;
				NavigationBarGroupItemsContainer content = group.ContentControl as NavigationBarGroupItemsContainer;
				if( content == null )
					throw new InvalidOperationException( "The NavigationBar supports displaying only NavigationBarItemsContainer as the group content." );
				// The item's bounds are converted from its container's coordinates to this
				// control's coordinates through screen space, so they can be compared with
				// ContentRectangle.
				Rectangle itemServerRect = this.RectangleToClient( content.RectangleToScreen( item.Bounds ) );

				if( itemServerRect.Top < contentRect.Top )
				{
					this.VScrollBar.Value += itemServerRect.Top - contentRect.Top;
				}
				else
				{
					int itemBottom = itemServerRect.Bottom;
					if( itemBottom > contentRect.Bottom )
					{
						this.VScrollBar.Value += itemBottom - contentRect.Bottom;
						// The header's position is relative to the content container, whose top is 0.
						if( groupHeader.Top < 0 )
							this.VScrollBar.Value += groupHeader.Top;
					}
				}
			}
			finally
			{
				PerformLayout();
			}
		}

		#endregion // EnsureItemVisible

		#region OnVisibleChanged

		/// <summary>
		/// Raises the <see cref="Control.VisibleChanged"/> event.
		/// </summary>
		/// <param name="e">Event arguments.</param>
		protected override void OnVisibleChanged( EventArgs e )
		{
			// base.OnVisibleChanged can make children raise size changes. The flag collapses them
			// into the single update below, which runs only when the control became visible.
			this.suppressReflectGroupPreferredSizeChanged = true;
			try
			{
				base.OnVisibleChanged( e );
			}
			finally
			{
				this.suppressReflectGroupPreferredSizeChanged = false;
			}
			if( this.Visible )
			{
				UpdateVerticalScrollBar();
				PerformLayout();
			}
		}
		#endregion // OnVisibleChanged

		#region DisplayRectangle

		public override Rectangle DisplayRectangle
		{
			get
			{
				// The skin border is taken off every side. Example: 200x300 with a 1-pixel border
				// gives (1,1,198,298).
				Rectangle result = base.DisplayRectangle;

				Padding borderPadding = this.GetBorderPadding();
				result.Offset( borderPadding.Left, borderPadding.Top );
				result.Size -= borderPadding.Size;

				return result;
			}
		}

		#endregion // DisplayRectangle

		#region ContentRectangle

		/// <summary>
		/// Gets the boundaries for the groups content.
		/// </summary>
		[Browsable( false )]
		public virtual Rectangle ContentRectangle
		{
			get
			{
				Rectangle contentRect = this.DisplayRectangle;

				// The scroll bar width is taken off on the right, and then the caption height off
				// the top.
				if( this.vScrollBarVisible )
					contentRect.Width -= System.Windows.Forms.SystemInformation.VerticalScrollBarWidth;

				if( this.CaptionVisible && this.caption != null )
				{
					Size captionSize = this.caption.PreferredSize;
					contentRect.Offset( 0, captionSize.Height );
					contentRect.Height -= captionSize.Height;
				}

				// Example: width 190 with ContentVerticalPadding 5 gives width 180 starting 5
				// pixels further right. The padding is applied horizontally, on the left and right
				// sides.
				contentRect.Width -= contentVerticalPadding * 2;
				contentRect.X += contentVerticalPadding;
				return contentRect;
			}
		}

		#endregion // ContentRectangle

		#region ContentVerticalPadding

		int contentVerticalPadding;
		/// <summary>
		/// Gets or sets the padding value for the control's content.
		/// </summary>
		[Category( "Appearance" )]
		[Description( "Gets or sets the padding value for the control's content." )]
		[DefaultValue( 0 )]
		public int ContentVerticalPadding
		{
			get
			{
				return this.contentVerticalPadding;
			}
			set
			{
				if( this.contentVerticalPadding == value )
					return;

				this.contentVerticalPadding = value;
				PerformLayout();
				Invalidate();
			}
		}

		#endregion // ContentVerticalPadding

		#region GetBorderPadding

		Padding GetBorderPadding()
		{
			// A Graphics object is created and disposed on each call, because the paint manager
			// measures the border against a device.
			using( Graphics graphics = CreateGraphics() )
			{
				return PaintManager.GetNavigationBarBorderSize( this, graphics );
			}
		}

		#endregion // GetBorderPadding

		#region LayoutAccordion

		/// <summary>
		/// Sets the target group container's size and performs layout in Accordion mode.
		/// </summary>
		protected internal virtual void LayoutAccordion()
		{
			// Accordion layout works from top to bottom. Only the expanded group gets content, and
			// it gets all the height that is left after the headers of the groups below it.
			Rectangle contentRect = this.ContentRectangle;
			int y = contentRect.Top;

			bool moveRestControlsOutOfScreen = false;
			bool addUpperBorder = false;
			int upperBorderHeight = this.outlookModeMaximizedLayoutModeUpperBorder.PreferredSize.Height;
			bool upperBorderDisplayed = false;
			for( int i = 0; i < groupHeadersList.Count; i++ )
			{
				NavigationBarGroupHeader groupHeader = groupHeadersList[ i ];
				forms.Control groupContentControl = groupHeader.Group.ContentControl;

				if( moveRestControlsOutOfScreen || !groupHeader.Group.Visible )
				{
					groupHeader.Bounds = LayoutUtils.MoveRectangleOutOfScreen( groupHeader.Bounds );
					if( groupContentControl != null )
						groupContentControl.Bounds = LayoutUtils.MoveRectangleOutOfScreen( groupContentControl.Bounds );
					continue;
				}
				else
				{
					// A single top border goes above the first visible group.
					if( !upperBorderDisplayed )
					{
						this.normalModeExpandedContentTopBorder.Bounds = new Rectangle( contentRect.Left, y, contentRect.Width, upperBorderHeight );
						y += upperBorderHeight;
						upperBorderDisplayed = true;
					}

					// Once a header would start below the view, it and every group after it are
					// moved off-screen.
					if( y > contentRect.Bottom )
					{
						groupHeader.Bounds = LayoutUtils.MoveRectangleOutOfScreen( groupHeader.Bounds );
						if( groupContentControl != null )
							groupContentControl.Bounds = LayoutUtils.MoveRectangleOutOfScreen( groupContentControl.Bounds );
						moveRestControlsOutOfScreen = true;
						continue;
					}

					if( addUpperBorder )
					{
						this.outlookModeMaximizedLayoutModeUpperBorder.Bounds = new Rectangle( contentRect.Left, y, contentRect.Width, upperBorderHeight );
						y += upperBorderHeight;
						addUpperBorder = false;
					}

					Size headerSize = groupHeader.PreferredSize;
					Rectangle headerBounds = new Rectangle( contentRect.Left, y, contentRect.Width, headerSize.Height );
					groupHeader.Bounds = headerBounds;
					y += headerSize.Height;

					if( groupContentControl != null )
					{
						if( groupHeader.Group.Expanded )
						{
							// Height needed by the groups below this one. Collapsed groups count
							// only their header, because GetHeightForGroup adds content only for
							// expanded groups.
							int requiredHeightForContentControls = 0;
							for( int j = i + 1; j < groupHeadersList.Count; j++ )
								requiredHeightForContentControls += GetHeightForGroup( groupHeadersList[ j ].Group );

							// Example: DisplayRectangle height 300, two headers of 25 below (50),
							// y = 51 and a border of 1 give targetHeight = 300 - 50 - 51 - 1 =
							// 198. The result can be zero or negative when space is short.
							int targetHeight =
								this.DisplayRectangle.Height
								- requiredHeightForContentControls
								- y
								- upperBorderHeight;
							Rectangle contentBounds = new Rectangle( contentRect.Left, y, contentRect.Width, targetHeight );
							groupContentControl.Bounds = contentBounds;
							y += targetHeight;
							addUpperBorder = true;
						}
						else
							groupContentControl.Bounds = LayoutUtils.MoveRectangleOutOfScreen( groupContentControl.Bounds );
					}
				}
			}
		}

		#endregion // LayoutAccordion

		#region VisibleOutlookGroupHeadersCount

		int visibleOutlookGroupHeaders;
		/// <summary>
		/// Gets or sets the number of visible outlook group headers.
		/// </summary>
		[Category( "Outlook Mode" )]
		[Description( "Gets or sets the number of visible outlook group headers." )]
		public int VisibleOutlookGroupHeadersCount
		{
			get
			{
				return this.visibleOutlookGroupHeaders;
			}
			set
			{
				if( this.visibleOutlookGroupHeaders == value )
					return;

				// The count may not exceed the number of visible groups. Negative values are not
				// rejected here.
				if( value > VisibleGroupCount )
					throw new ArgumentException( "Count cannot be set to a value greater than visible groups count." );

				this.visibleOutlookGroupHeaders = value;
				// The icon bar buttons and menu depend on how many headers are stacked, so they
				// are rebuilt before layout.
				this.outlookIconBar.RecreateGroupHeaderButtons();
				this.outlookIconBar.DropDown.RebuildPopupMenu( false );
				this.outlookIconBar.PerformLayout();
				this.PerformLayout();
				if( this.visibleOutlookGroupHeadersCountChanged != null )
					this.visibleOutlookGroupHeadersCountChanged( this, EventArgs.Empty );
			}
		}

		EventHandler visibleOutlookGroupHeadersCountChanged;
		/// <summary>
		/// Occurs when VisibleOutlookGroupHeadersCount changes.
		/// </summary>
		[Category( "Behavior" )]
		[Description( "Occurs when VisibleOutlookGroupHeadersCount changes." )]
		public event EventHandler VisibleOutlookGroupHeadersCountChanged
		{
			add
			{
				this.visibleOutlookGroupHeadersCountChanged += value;
			}
			remove
			{
				this.visibleOutlookGroupHeadersCountChanged -= value;
			}
		}

		#endregion // VisibleOutlookGroupHeadersCount

		#region OutlookIconBarVisible

		bool outlookIconBarVisible = true;
		/// <summary>
		/// Gets or sets the boolean flag that determines if the outlook icon bar is visible.
		/// </summary>
		[Category( "Outlook Mode" )]
		[DefaultValue( true )]
		[Description( "Gets or sets the boolean flag that determines if the outlook icon bar is visible." )]
		public bool OutlookIconBarVisible
		{
			get
			{
				return this.outlookIconBarVisible;
			}
			set
			{
				// Setting this is only allowed in Outlook mode, while reading it works in any
				// mode.
				if( this.BehaviorMode != GroupedNavigationBarBehaviorMode.Outlook )
					throw new InvalidOperationException( "The property is settable only in Outlook mode." );

				if( this.outlookIconBarVisible == value )
					return;

				this.outlookIconBarVisible = value;
				ReflectGroupPreferredSizeChanged();
				Invalidate();
			}
		}

		#endregion // OutlookIconBarVisible

		#region OutlookIconBarDropDownVisible

		bool outlookIconBarDropDownVisible = true;
		/// <summary>
		/// Gets or sets the boolean flag that determines if the outlook item bar drop down is visible.
		/// </summary>
		[Category( "Outlook Mode" )]
		[DefaultValue( true )]
		[Description( "Gets or sets the boolean flag that determines if the outlook item bar drop down is visible." )]
		public bool OutlookIconBarDropDownVisible
		{
			get
			{
				return this.outlookIconBarDropDownVisible;
			}
			set
			{
				if( this.BehaviorMode != GroupedNavigationBarBehaviorMode.Outlook )
					throw new InvalidOperationException( "The property is settable only in Outlook mode." );

				if( this.outlookIconBarDropDownVisible == value )
					return;

				this.outlookIconBarDropDownVisible = value;
				this.outlookIconBar.PerformLayout();
				ReflectGroupPreferredSizeChanged();
				Invalidate();
			}
		}

		#endregion // OutlookIconBarDropDownVisible

		#region VisibleGroupCount

		/// <summary>
		/// Gets the number of visible groups.
		/// </summary>
		[Browsable( false )]
		public int VisibleGroupCount
		{
			get
			{
				return visibleGroups.Count;
			}
		}

		#endregion // VisibleGroupCount

		#region CaptionVisible

		bool captionVisible = true;
		/// <summary>
		/// Gets or sets the boolean flag that determines if the caption is visible.
		/// </summary>
		[Category( "Behavior" )]
		[DefaultValue( true )]
		[Description( "Gets or sets the boolean flag that determines if the caption is visible." )]
		public bool CaptionVisible
		{
			get
			{
				return this.captionVisible;
			}
			set
			{
				if( this.captionVisible == value )
					return;

				this.captionVisible = value;
				UpdateVerticalScrollBar();
				PerformLayout();
			}
		}

		#endregion // CaptionVisible

		#region MinimizeButtonVisible

		bool minimizeButtonVisible;
		/// <summary>
		/// Gets or sets the boolean flag that determines if the minimize button is visible.
		/// </summary>
		[Category( "Outlook Mode" )]
		[DefaultValue( false )]
		[Description( "Gets or sets the boolean flag that determines if the minimize button is visible." )]
		public bool MinimizeButtonVisible
		{
			get
			{
				return this.minimizeButtonVisible;
			}
			set
			{
				if( this.minimizeButtonVisible == value )
					return;

				this.minimizeButtonVisible = value;
				this.caption.PerformLayout();
				UpdateVerticalScrollBar();
				PerformLayout();
			}
		}

		#endregion // MinimizeButtonVisible

		#region HideOnCloseButtonClick

		bool hideOnCloseButtonClick = true;
		/// <summary>
		/// Gets or sets a boolean value that determines if the control should hide itself on the close button click.
		/// </summary>
		[DefaultValue( true )]
		[Description( "Gets or sets a boolean value that determines if the control should hide itself on the close button click." )]
		[Category( "Behavior" )]
		public bool HideOnCloseButtonClick
		{
			get
			{
				return this.hideOnCloseButtonClick;
			}
			set
			{
				if( this.hideOnCloseButtonClick == value )
					return;

				this.hideOnCloseButtonClick = value;
			}
		}

		#endregion // HideOnCloseButtonClick

		#region OnCloseButtonClick

		/// <summary>
		/// Raises the CloseButtonClick event.
		/// </summary>
		protected virtual void OnCloseButtonClick()
		{
		}

		#endregion // OnCloseButtonClick

		#region CloseButtonClick

		EventHandler closeButtonClick;
		/// <summary>
		/// Occurs when the close button is clicked.
		/// </summary>
		[Category( "Behavior" )]
		[Description( "Occurs when the close button is clicked." )]
		public event EventHandler CloseButtonClick
		{
			add
			{
				this.closeButtonClick += value;
			}
			remove
			{
				this.closeButtonClick -= value;
			}
		}

		#endregion // CloseButtonClick

		#region InvokeOnCloseButtonClick

		internal void InvokeOnCloseButtonClick()
		{
			// The control is hidden before CloseButtonClick is raised, so handlers already see it
			// hidden.
			if( this.HideOnCloseButtonClick )
				this.Hide();
			OnCloseButtonClick();
			if( this.closeButtonClick != null )
				this.closeButtonClick( this, EventArgs.Empty );
		}

		#endregion // InvokeOnCloseButtonClick

		#region InvokeOnMinimizeButtonClick

		/// <summary>
		/// Raises the MinimizeButtonClick event.
		/// </summary>
		/// <returns>The result of the base.OnMinimizeButtonClick invokation.</returns>
		protected virtual bool OnMinimizeButtonClick()
		{
			return false;
		}


		internal void InvokeOnMinimizeButtonClick()
		{
			// A derived class can return true to handle the click itself and keep the control from
			// minimizing.
			if( !OnMinimizeButtonClick() )
				this.Minimized = true;
		}

		#endregion // InvokeOnMinimizeButtonClick

		#region InvokeOnRestoreButtonClick

		/// <summary>
		/// Raises the on restore button click event.
		/// </summary>
		/// <returns>The result of the base.OnRestoreButtonClick invokation.</returns>
		protected virtual bool OnRestoreButtonClick()
		{
			return false;
		}

		internal void InvokeOnRestoreButtonClick()
		{
			if( !OnRestoreButtonClick() )
				this.Minimized = false;
		}

		#endregion // InvokeOnRestoreButtonClick

		#region CloseButtonVisible

		bool closeButtonVisible = false;
		/// <summary>
		/// Gets or sets the boolean flag that determines if the close button is visible.
		/// </summary>
		[Category( "Behavior" )]
		[DefaultValue( false )]
		[Description( "Gets or sets the boolean flag that determines if the close button is visible." )]
		public bool CloseButtonVisible
		{
			get
			{
				return this.closeButtonVisible;
			}
			set
			{
				if( this.closeButtonVisible == value )
					return;

				this.closeButtonVisible = value;
				this.caption.PerformLayout();
				UpdateVerticalScrollBar();
				PerformLayout();
			}
		}

		#endregion // CloseButtonVisible

		#region MinimizeButtonDirection

		NavigationBarCaptionMinimizeButtonDirection minimizeButtonDirection;
		/// <summary>
		/// Gets or sets the direction for the minimize button.
		/// </summary>
		[Category( "Outlook Mode" )]
		[DefaultValue( NavigationBarCaptionMinimizeButtonDirection.Up )]
		[Description( "Gets or sets the direction for the minimize button." )]
		public NavigationBarCaptionMinimizeButtonDirection MinimizeButtonDirection
		{
			get
			{
				return this.minimizeButtonDirection;
			}
			set
			{
				if( this.minimizeButtonDirection == value )
					return;

				this.minimizeButtonDirection = value;
				if( this.CaptionVisible && this.MinimizeButtonVisible )
					Refresh();
			}
		}

		#endregion // MinimizeButtonDirection

		#region GetPreferredSize

		/// <summary>
		/// Calculates the size of the text drawing area.
		/// </summary>
		/// <param name="proposedSize">Proposed size.</param>
		/// <returns>Preferred size.</returns>
		public override Size GetPreferredSize( Size proposedSize )
		{
			Size result = System.Drawing.Size.Empty;
			switch( this.BehaviorMode )
			{
				case GroupedNavigationBarBehaviorMode.Normal:
					result = GetPreferredSizeNormal();
					break;
				case GroupedNavigationBarBehaviorMode.Accordion:
					result = GetPreferredSizeAccordion();
					break;
				case GroupedNavigationBarBehaviorMode.Outlook:
					result = GetPreferredSizeOutlook();
					break;
			}
			// The border is added once on top of the size of whichever mode is active.
			return result + this.GetBorderPadding().Size;
		}

		protected internal virtual Size GetPreferredSizeNormal()
		{
			Size result;
			result = System.Drawing.Size.Empty;
			Size size;
			bool needToAddUpperBorderHeight = false;
			int upperBorderHeight = this.PaintManager.MeasureGroupHeaderUpperBorderLineHeight( this );
			foreach( NavigationBarGroup group in visibleGroups )
			{
				NavigationBarGroupHeader groupHeader = GetHeaderByGroup( group );

				// As in GetExpandedContentsHeight, a border is counted only after an expanded
				// group.
				if( needToAddUpperBorderHeight )
				{
					result.Height += upperBorderHeight;
					needToAddUpperBorderHeight = false;
				}

				size = groupHeader.PreferredSize;
				result.Height += size.Height;
				if( result.Width < size.Width )
					result.Width = size.Width;

				forms.Control contentControl = group.ContentControl;
				if( contentControl != null && group.Expanded )
				{
					size = GetGroupContentControlSize( groupHeader.Group );
					result.Height += size.Height;
					if( result.Width < size.Width )
						result.Width = size.Width;
					needToAddUpperBorderHeight = true;
				}
			}

			if( this.CaptionVisible )
			{
				size = this.caption.PreferredSize;
				result.Height += size.Height;
				if( result.Width < size.Width )
					result.Width = size.Width;
			}

			return result;
		}

		protected internal virtual Size GetPreferredSizeAccordion()
		{
			Size result, size;
			result = System.Drawing.Size.Empty;
			foreach( NavigationBarGroup group in visibleGroups )
			{
				NavigationBarGroupHeader groupHeader = GetHeaderByGroup( group );
				size = groupHeader.PreferredSize;
				result.Height += size.Height;
				if( result.Width < size.Width )
					result.Width = size.Width;
			}

			NavigationBarGroup expandedGroup = this.ExpandedGroup;
			if( expandedGroup != null )
			{
				forms.Control contentControl = expandedGroup.ContentControl;
				if( contentControl != null )
				{
					size = contentControl.PreferredSize;
					result.Height += size.Height;
					if( result.Width < size.Width )
						result.Width = size.Width;
				}
			}

			if( this.CaptionVisible )
			{
				size = this.caption.PreferredSize;
				result.Height += size.Height;
				if( result.Width < size.Width )
					result.Width = size.Width;
			}

			return result;
		}

		protected internal virtual Size GetPreferredSizeOutlook()
		{
			Size size;
			NavigationBarGroupHeader groupHeader;
			Size result = System.Drawing.Size.Empty;

			if( this.Minimized )
			{
				// When minimized, the header of every group in Groups is counted, hidden ones
				// included. The expanded content below adds height but never width.
				foreach( NavigationBarGroup group in this.Groups )
				{
					groupHeader = GetHeaderByGroup( group );
					size = groupHeader.PreferredSize;
					result.Height += size.Height;
					if( result.Width < size.Width )
						result.Width = size.Width;
				}
			}
			else
			{
				// Assumes VisibleOutlookGroupHeadersCount does not exceed visibleGroups.Count.
				// UpdateVisibilityData and the setter keep it within that limit.
				for( int i = 0; i < this.VisibleOutlookGroupHeadersCount; i++ )
				{
					NavigationBarGroup group = visibleGroups[ i ];
					groupHeader = GetHeaderByGroup( group );
					size = groupHeader.PreferredSize;
					result.Height += size.Height;
					if( result.Width < size.Width )
						result.Width = size.Width;
				}
			}

			if( this.OutlookHeadersSplitterVisible )
			{
				size = this.outlookHeadersSplitter.PreferredSize;
				result.Height += size.Height;
				if( result.Width < size.Width )
					result.Width = size.Width;
			}

			if( this.OutlookIconBarVisible )
			{
				size = outlookIconBar.PreferredSize;
				result.Height += size.Height;
				if( result.Width < size.Width )
					result.Width = size.Width;
			}

			NavigationBarGroup expandedGroup = this.ExpandedGroup;
			if( expandedGroup != null )
			{
				forms.Control contentControl = expandedGroup.ContentControl;
				if( contentControl != null )
				{
					size = contentControl.PreferredSize;
					result.Height += size.Height;
					if( !this.Minimized && result.Width < size.Width )
						result.Width = size.Width;
				}
			}

			if( this.CaptionVisible )
			{
				size = this.caption.PreferredSize;
				result.Height += size.Height;
				if( result.Width < size.Width )
					result.Width = size.Width;
			}

			return result;
		}

		#endregion // GetPreferredSize

		#region GetVisibleOutlookGroupHeadersCountByProposedHeadersHeight

		/// <summary>
		/// Gets the visible outlook group headers count for the specified proposed vertical area for group headers in Outlook mode.
		/// </summary>
		/// <param name="proposedHeight">Proposed height.</param>
		/// <returns>Visible groups count.</returns>
		protected internal int GetVisibleOutlookGroupHeadersCountByProposedHeadersHeight( int proposedHeight )
		{
			// Returns how many headers fit strictly within proposedHeight. Example: headers of 30
			// and a height of 100 give 3 (90 < 100). A height of 90 gives 2, because reaching the
			// limit exactly does not count.
			int heightUsed = 0;
			int groupHeadersCount = 0;
			foreach( NavigationBarGroup group in visibleGroups )
			{
				NavigationBarGroupHeader groupHeader = GetHeaderByGroup( group );
				Size size = groupHeader.PreferredSize;
				heightUsed += size.Height;
				if( heightUsed >= proposedHeight )
					return groupHeadersCount;
				groupHeadersCount++;
			}

			return groupHeadersCount;
		}

		#endregion // GetVisibleOutlookGroupHeadersCountByProposedHeadersHeight

		#region LayoutOutlook

		/// <summary>
		/// Outlook layout works upward from the bottom: icon bar, then the stacked headers from
		/// last to first, a border above the first, then the splitter. The expanded content fills
		/// whatever space is left above.
		/// </summary>
		protected virtual void LayoutOutlook()
		{
			Rectangle contentRect = this.ContentRectangle;
			int bottom = contentRect.Bottom;

			if( this.OutlookIconBarVisible )
			{
				Size size = outlookIconBar.PreferredSize;
				Rectangle r = new Rectangle( contentRect.Left, bottom - size.Height, contentRect.Width, size.Height );
				outlookIconBar.Bounds = r;
				bottom -= size.Height;
			}
			else
				outlookIconBar.Bounds = System.Drawing.Rectangle.Empty;

			int visibleCount = this.VisibleOutlookGroupHeadersCount;
			int upperBorderHeight = this.outlookModeMaximizedLayoutModeUpperBorder.PreferredSize.Height;
			Rectangle r2;
			for( int i = visibleCount - 1; i >= 0; i-- )
			{
				NavigationBarGroup group = visibleGroups[ i ];
				var groupHeader = GetHeaderByGroup( group );
				Size size = groupHeader.PreferredSize;
				r2 = new Rectangle( contentRect.Left, bottom - size.Height, contentRect.Width, size.Height );
				groupHeader.Bounds = r2;
				bottom -= size.Height;

				if( i == 0 )
				{
					// The border starts 1 pixel above the top header, so the two overlap by one
					// pixel.
					this.outlookModeMaximizedLayoutModeUpperBorder.Bounds = new Rectangle( contentRect.Left, bottom - 1, contentRect.Width, upperBorderHeight );
					bottom -= upperBorderHeight;
				}
			}

			// Visible groups beyond the stacked count, and all hidden groups, get empty header
			// bounds. They are reachable only through the icon bar.
			for( int i = visibleCount; i < visibleGroups.Count; i++ )
			{
				GetHeaderByGroup( visibleGroups[ i ] ).Bounds = System.Drawing.Rectangle.Empty;
			}

			foreach( NavigationBarGroup group in this.Groups )
			{
				if( !group.Visible )
					GetHeaderByGroup( group ).Bounds = System.Drawing.Rectangle.Empty;
			}

			if( this.OutlookHeadersSplitterVisible )
			{
				Size size = this.outlookHeadersSplitter.PreferredSize;
				r2 = new Rectangle( contentRect.Left, bottom - size.Height, contentRect.Width, size.Height );
				this.outlookHeadersSplitter.Bounds = r2;
				bottom -= size.Height;
			}
			else
				this.outlookHeadersSplitter.Bounds = System.Drawing.Rectangle.Empty;

			foreach( NavigationBarGroup group in this.Groups )
			{
				if( !group.Expanded )
				{
					forms.Control groupContent = group.ContentControl;
					if( groupContent != null )
						groupContent.Bounds = LayoutUtils.MoveRectangleOutOfScreen( groupContent.Bounds );
				}
			}


			// When minimized, this rectangle goes to the drop-down button and the expanded content
			// is moved off-screen. Otherwise the content fills it.
			Rectangle groupContentRect = new Rectangle( contentRect.Left, contentRect.Top, contentRect.Width, bottom - contentRect.Top );
			if( this.Minimized )
			{
				if( this.ExpandedGroup != null )
				{
					forms.Control content = this.ExpandedGroup.ContentControl;
					if( content != null )
						content.Bounds = LayoutUtils.MoveRectangleOutOfScreen( content.Bounds );
				}
				this.outlookMinimizedContentDropDown.Bounds = groupContentRect;
			}
			else
			{
				this.outlookMinimizedContentDropDown.Bounds = System.Drawing.Rectangle.Empty;
				if( this.ExpandedGroup != null )
				{
					forms.Control content = this.ExpandedGroup.ContentControl;
					if( content != null )
						content.Bounds = groupContentRect;
				}
			}
		}

		#endregion // LayoutOutlook

		#region OnLayout

		/// <summary>
		/// The base handler is not called. Any resize recomputes the scroll range before the
		/// layout.
		/// </summary>
		protected override void OnSizeChanged( EventArgs e )
		{
			this.UpdateVerticalScrollBar();
			this.PerformLayout();
		}

		protected override void OnLayout( LayoutEventArgs levent )
		{
			// The caption takes the top of the display rectangle. The scroll bar takes the right
			// strip below the caption.
			Rectangle displayRect = this.DisplayRectangle;

			Size size;
			if( this.CaptionVisible )
			{
				size = this.caption.PreferredSize;
				this.caption.Bounds = new Rectangle( displayRect.Left, displayRect.Top, displayRect.Width, size.Height );
				displayRect.Offset( 0, size.Height );
				displayRect.Height -= size.Height;
			}
			else
				this.caption.Bounds = System.Drawing.Rectangle.Empty;

			if( this.vScrollBarVisible )
			{
				int scrollerW = System.Windows.Forms.SystemInformation.VerticalScrollBarWidth;
				this.VScrollBar.Bounds = new Rectangle( displayRect.Right - scrollerW, displayRect.Top, scrollerW, displayRect.Height );
			}
			else
				this.VScrollBar.Bounds = System.Drawing.Rectangle.Empty;

			if( this.behaviorMode != GroupedNavigationBarBehaviorMode.Outlook )
			{
				this.outlookIconBar.Bounds = System.Drawing.Rectangle.Empty;
				this.outlookHeadersSplitter.Bounds = System.Drawing.Rectangle.Empty;
				this.outlookMinimizedContentDropDown.Bounds = System.Drawing.Rectangle.Empty;
			}

			// Both border lines are reset on every pass. Only the layout of the current mode
			// places them again.
			this.outlookModeMaximizedLayoutModeUpperBorder.Bounds = System.Drawing.Rectangle.Empty;
			this.normalModeExpandedContentTopBorder.Bounds = System.Drawing.Rectangle.Empty;

			if( this.behaviorMode != GroupedNavigationBarBehaviorMode.Normal )
				this.normalModeContentContainer.Bounds = System.Drawing.Rectangle.Empty;

			switch( this.BehaviorMode )
			{
				case GroupedNavigationBarBehaviorMode.Normal:
					{
						foreach( NavigationBarGroupHeaderUpperBorderLine border in groupHeadersUpperBorderList )
							border.Bounds = System.Drawing.Rectangle.Empty;
						// In Normal mode the container fills ContentRectangle. Its own layout
						// places headers and contents through LayoutContentInNormalMode.
						this.normalModeContentContainer.Bounds = this.ContentRectangle;
						break;
					}
				case GroupedNavigationBarBehaviorMode.Accordion:
					LayoutAccordion();
					break;
				case GroupedNavigationBarBehaviorMode.Outlook:
					LayoutOutlook();
					break;
			}
			Invalidate();
		}

		#endregion // OnLayout

		#region Get*Group

		/// <summary>
		/// Gets the visible group by the specified index.
		/// </summary>
		/// <param name="index">Group index, zero-based.</param>
		/// <returns>Group object.</returns>
		public NavigationBarGroup GetVisibleGroupByIndex( int index )
		{
			// The index is into the visible groups only. An index out of range throws
			// ArgumentOutOfRangeException.
			return this.visibleGroups[ index ];
		}

		#endregion // Get*Group

		#region MakeVisibleGroupsList

		/// <summary>
		/// Rebuilds the list of visible groups.
		/// </summary>
		void UpdateVisibilityData()
		{
			// visibleGroups keeps the order of Groups. All layout, counting and index-based
			// lookups depend on that order.
			this.visibleGroups.Clear();
			foreach( NavigationBarGroup group in this.Groups )
			{
				if( group.Visible )
					this.visibleGroups.Add( group );
			}
			if( this.BehaviorMode == GroupedNavigationBarBehaviorMode.Outlook )
			{
				// Keeps the number of stacked headers valid when groups become hidden or are
				// removed.
				if( this.VisibleOutlookGroupHeadersCount > VisibleGroupCount )
					this.VisibleOutlookGroupHeadersCount = VisibleGroupCount;
			}
		}

		#endregion // MakeVisibleGroupsList

		#region Groups

		/// <summary>
		/// Gets the collection of groups.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public ListWithEvents<NavigationBarGroup> Groups
		{
			get
			{
				return this.groups;
			}
		}

		#endregion // Groups

		#region GroupExpandButtonsVisible

		bool groupExpandButtonsVisible = true;
		/// <summary>
		/// Gets or sets a boolean flag that determines if the group expand buttons are visible.
		/// </summary>
		[Category( "Appearance" )]
		[DefaultValue( true )]
		[Description( "Gets or sets a boolean flag that determines if the group expand buttons are visible." )]
		public bool GroupExpandButtonsVisible
		{
			get
			{
				return this.groupExpandButtonsVisible;
			}
			set
			{
				if( this.groupExpandButtonsVisible == value )
					return;

				this.groupExpandButtonsVisible = value;
				ReflectGroupPreferredSizeChanged();
				RefreshHeaders();
				Invalidate();
			}
		}

		void RefreshHeaders()
		{
			foreach( NavigationBarGroup group in this.visibleGroups )
			{
				GetHeaderByGroup( group ).PerformLayout();
			}
		}

		#endregion // GroupExpandButtonsVisible

		#region BorderVisible

		bool borderVisible = false;
		/// <summary>
		/// Gets or sets a boolean flag that determines if the control should draw border for itself.
		/// </summary>
		[Category( "Appearance" )]
		[DefaultValue( false )]
		[Description( "Gets or sets a boolean flag that determines if the control should draw border for itself." )]
		public bool BorderVisible
		{
			get
			{
				return this.borderVisible;
			}
			set
			{
				if( this.borderVisible == value )
					return;

				this.borderVisible = value;
				ReflectGroupPreferredSizeChanged();
				Invalidate();
			}
		}

		#endregion // BorderVisible

		#region PaintBackground / OnPaintForeground

		/// <summary>
		/// Paints the background of the control.
		/// </summary>
		/// <param name="e">Event arguments.</param>
		protected override void PaintBackground( PaintEventArgs e )
		{
			base.PaintStandardBackground( e );
			this.PaintManager.PaintNavigationBarBackground( this, e.Graphics );
		}

		/// <summary>
		/// Paints the foreground of the control.
		/// </summary>
		/// <param name="e">Event arguments.</param>
		protected override void OnPaintForeground( PaintEventArgs e )
		{
			this.PaintManager.PaintNavigationBarForeground( this, e.Graphics );
		}

		#endregion // PaintBackground / OnPaintForeground

		#region LayoutContentInNormalMode

		/// <summary>
		/// Sets the target group container's size and performs layout in Normal mode.
		/// </summary>
		protected internal virtual void LayoutContentInNormalMode()
		{
			// Content is positioned relative to the container. With the scroll bar shown,
			// everything moves up by the scroll value.
			Rectangle contentRect = this.normalModeContentContainer.ClientRectangle;
			Size size;
			int y = contentRect.Top;
			if( this.vScrollBarVisible )
			{
				int val = this.VScrollBar.Value;
				int offsetToScrollTo = contentRect.Height;
				int remainingContent = this.VScrollBar.Maximum - val;
				int delta = offsetToScrollTo - remainingContent;
				// If the view has been scrolled past the end of the content, for example after
				// groups collapsed, the value is pulled back and the layout starts again. Example:
				// Maximum 500, a view of 200 and a value of 400 leave 100 remaining, so the value
				// becomes 300.
				if( this.VScrollBar.Value > this.VScrollBar.Minimum && delta > 0 )
				{
					this.suppressScrollBarValueChangedMethodCall = true;
					try
					{
						this.VScrollBar.Value -= delta;
					}
					finally 
					{
						this.suppressScrollBarValueChangedMethodCall = false;
					}
					LayoutContentInNormalMode();
					return;
				}
				y -= val;
			}
			// True at the start, so the first visible group gets an upper border above it. After
			// that, a border goes only before a group that follows an expanded group.
			bool addUpperBorder = true;
			int upperBorderHeight = this.PaintManager.MeasureGroupHeaderUpperBorderLineHeight( this );

			foreach( NavigationBarGroupHeader groupHeader in groupHeadersList )
			{
				forms.Control groupContentControl = groupHeader.Group.ContentControl;

				if( !groupHeader.Group.Visible )
				{
					groupHeader.Bounds = LayoutUtils.MoveRectangleOutOfScreen( groupHeader.Bounds );
					if( groupContentControl != null )
						groupContentControl.Bounds = LayoutUtils.MoveRectangleOutOfScreen( groupContentControl.Bounds );
					continue;
				}

				if( addUpperBorder )
				{
					NavigationBarGroupHeaderUpperBorderLine upperBorder = GetUpperBorderByGroup( groupHeader.Group );
					upperBorder.Bounds = new Rectangle( contentRect.Left, y, contentRect.Width, upperBorderHeight );
					y += upperBorderHeight;
					addUpperBorder = false;
				}

				size = groupHeader.PreferredSize;
				Rectangle headerBounds = new Rectangle( contentRect.Left, y, contentRect.Width, size.Height );
				groupHeader.Bounds = headerBounds;
				y += size.Height;

				if( groupContentControl != null && groupHeader.Group.Expanded )
				{
					size = GetGroupContentControlSize( groupHeader.Group );
					Rectangle contentBounds = new Rectangle( contentRect.Left, y, contentRect.Width, size.Height );
					groupContentControl.Bounds = contentBounds;
					y += size.Height;
					addUpperBorder = true;
				}
			}
		}

		#endregion // LayoutContentInNormalMode

		#region ISupportInitialize Members

		[Browsable( false )]
		public bool Initializing
		{
			get
			{
				return this.initializationInProgress;
			}
		}

		/// <summary>
		/// The control and the normal-mode container both stay suspended until EndInit.
		/// Initializing makes UpdateVerticalScrollBar return early during that time.
		/// </summary>
		public void BeginInit()
		{
			this.SuspendLayout();
			if( this.normalModeContentContainer != null )
				this.normalModeContentContainer.SuspendLayout();
			this.initializationInProgress = true;
		}

		public void EndInit()
		{
			// The flag is cleared before ResumeLayout, so the layout that runs on resume already
			// sees initialization as finished.
			this.initializationInProgress = false;
			this.ResumeLayout();
			if( this.normalModeContentContainer != null )
				this.normalModeContentContainer.ResumeLayout( false );
		}
		#endregion // ISupportInitialize Members

		#region NavigationBarPaintManagerFactory

		/// <summary>
		/// Gets the instance of the paint maneger factory which provides paint manager instances used during rendering process.
		/// </summary>
		public static INavigationBarPaintManagerFactory NavigationBarPaintManagerFactory
		{
			get
			{
				return SkinManager.GetPaintManagerFactory<INavigationBarPaintManagerFactory>( Product.NavigationBar );
			}
		}

		#endregion // NavigationBarPaintManagerFactory

		#region InvokeOnSelectedItemChanged

		internal void InvokeOnSelectedItemChanged( NavigationBarItem navigationBarItem )
		{
			if( this.itemSelectionChanged != null )
				this.itemSelectionChanged( this, new GroupedNavigationBarItemEventArgs( navigationBarItem ) );
		}

		#endregion // InvokeOnSelectedItemChanged

		#region ItemSelectionChanged

		EventHandler<GroupedNavigationBarItemEventArgs> itemSelectionChanged;
		/// <summary>
		/// Occurs when the selected item changes.
		/// </summary>
		[Category( "Behavior" )]
		public event EventHandler<GroupedNavigationBarItemEventArgs> ItemSelectionChanged
		{
			add
			{
				this.itemSelectionChanged += value;
			}
			remove
			{
				this.itemSelectionChanged -= value;
			}
		}
		#endregion // ItemSelectionChanged

		#region Nested classes

		sealed class InputSpyEventHandlers : IInputSpyKeyboardListener, IInputSpyListener, IInputSpyMouseListener
		{
			public InputSpyEventHandlers()
			{
			}
		}

		#endregion // Nested classes
	}
}
