/*
 * Tests the grouped navigation bar by sending mouse input through each control's own protected
 * handlers. CreateBar gives every test a fresh 200 by 400 bar of groups titled "Group g", each
 * holding three items titled "Item g.i". Descendants walks the control tree so that tests can find
 * headers, captions and icon-bar parts that the bar creates itself. Call invokes a protected
 * handler by reflection, and Click pairs OnMouseDown with OnMouseUp. The assertions then read
 * group expansion, item selection, raised events, Outlook popups and counts straight from the bar.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using WinControl = System.Windows.Forms.Control;

namespace SolviZa.Tests
{
	/// <summary>
	/// Drives the bar the way a user does: mouse presses go through the controls' own handlers.
	/// Needs a display (run under xvfb-run).
	/// </summary>
	public class NavigationBarTests
	{
		/// <summary>
		/// Item images are null, so the layout rests on text alone.
		/// </summary>
		static GroupedNavigationBar CreateBar( GroupedNavigationBarBehaviorMode mode, int groupCount = 3 )
		{
			var bar = new GroupedNavigationBar { Size = new System.Drawing.Size( 200, 400 ), Text = "Bar", BehaviorMode = mode };
			for( int g = 0; g < groupCount; g++ )
			{
				var container = new NavigationBarGroupItemsContainer();
				for( int i = 0; i < 3; i++ )
					container.Items.Add( new NavigationBarItem( "Item " + g + "." + i, null, null ) );
				bar.Groups.Add( new NavigationBarGroup { Title = "Group " + g, ContentControl = container } );
			}
			return bar;
		}

		/// <summary>
		/// Depth first: each child comes before its own children.
		/// </summary>
		static IEnumerable<WinControl> Descendants( WinControl control )
		{
			for( int i = 0; i < control.Controls.Count; i++ )
			{
				WinControl child = control.Controls[ i ];
				yield return child;
				foreach( WinControl d in Descendants( child ) )
					yield return d;
			}
		}

		static NavigationBarGroupHeader HeaderOf( GroupedNavigationBar bar, NavigationBarGroup group )
		{
			// Single throws unless exactly one header belongs to the group.
			return Descendants( bar ).OfType<NavigationBarGroupHeader>().Single( h => h.Group == group );
		}

		static NavigationBarItem ItemOf( NavigationBarGroup group, int index )
		{
			// Works only when the group's content is an items container, as CreateBar builds it.
			return ( (NavigationBarGroupItemsContainer)group.ContentControl ).Items[ index ];
		}

		static void Call( WinControl control, string method, EventArgs e )
		{
			// Looks up a non-public instance method whose parameter type is the argument's runtime
			// type, such as OnMouseDown(MouseEventArgs) or OnClick(EventArgs).
			control.GetType().GetMethod( method, BindingFlags.Instance | BindingFlags.NonPublic, null, new[] { e.GetType() }, null ).Invoke( control, new object[] { e } );
		}

		static void Click( WinControl control )
		{
			// A single left click at (2, 2), inside any control that is at least 3 pixels wide and
			// tall.
			var e = new MouseEventArgs( MouseButtons.Left, 1, 2, 2, 0 );
			Call( control, "OnMouseDown", e );
			Call( control, "OnMouseUp", e );
		}

		[Fact]
		public void NormalMode_HeaderClickCollapsesAndExpandsItsGroup()
		{
			var bar = CreateBar( GroupedNavigationBarBehaviorMode.Normal );
			var group = bar.Groups[ 1 ];
			var changed = new List<string>();
			bar.GroupExpansionChanged += ( s, e ) => changed.Add( e.Group.Title + "=" + e.Group.Expanded );

			// Groups start expanded in Normal mode, so the first click collapses the group and
			// hides its content.
			Click( HeaderOf( bar, group ) );
			Assert.False( group.Expanded );
			Assert.False( group.ContentControl.Visible );

			Click( HeaderOf( bar, group ) );
			Assert.True( group.Expanded );
			Assert.Equal( new[] { "Group 1=False", "Group 1=True" }, changed );
			// In Normal mode groups expand on their own, and ExpandedGroup stays null.
			Assert.Null( bar.ExpandedGroup );
		}

		[Fact]
		public void NormalMode_OnlyOneGroupCanBeExpandedKeepsTheLastOneExpanded()
		{
			var bar = CreateBar( GroupedNavigationBarBehaviorMode.Normal );
			bar.OnlyOneGroupCanBeExpanded = true;
			// Turning the option on keeps only the first group expanded.
			Assert.Equal( new[] { true, false, false }, bar.Groups.Select( g => g.Expanded ) );

			bar.Groups[ 2 ].Expanded = true;
			Assert.Equal( new[] { false, false, true }, bar.Groups.Select( g => g.Expanded ) );

			bar.AllowCollapseAllGroups = false;
			// With AllowCollapseAllGroups off, clicking the last open group's header leaves it
			// expanded.
			Click( HeaderOf( bar, bar.Groups[ 2 ] ) );
			Assert.True( bar.Groups[ 2 ].Expanded );
		}

		[Fact]
		public void AccordionMode_HeaderClickExpandsOnlyThatGroup()
		{
			var bar = CreateBar( GroupedNavigationBarBehaviorMode.Accordion );
			bar.ExpandedGroup = bar.Groups[ 0 ];
			NavigationBarGroup oldValue = null;
			bar.ExpandedGroupChanged += ( s, e ) => oldValue = e.OldValue;

			Click( HeaderOf( bar, bar.Groups[ 2 ] ) );

			Assert.Same( bar.Groups[ 2 ], bar.ExpandedGroup );
			Assert.Same( bar.Groups[ 0 ], oldValue );
			Assert.Equal( new[] { false, false, true }, bar.Groups.Select( g => g.Expanded ) );
			// The expanded content fills the room between the headers; the others are out of sight.
			Assert.True( bar.Groups[ 2 ].ContentControl.Height > 200 );
			Assert.True( bar.Groups[ 0 ].ContentControl.Bottom < 0 );
			// Collapsing a group that is already collapsed leaves the open one open.
			bar.Groups[ 0 ].Expanded = false;
			Assert.Same( bar.Groups[ 2 ], bar.ExpandedGroup );

			// ExpandedGroup is set after the mode switch, and the lambda as a whole must throw.
			Assert.Throws<InvalidOperationException>( () => { bar.BehaviorMode = GroupedNavigationBarBehaviorMode.Normal; bar.ExpandedGroup = bar.Groups[ 1 ]; } );
		}

		[Fact]
		public void Items_RadioSelectionMovesTheSelectionAndRaisesBothEvents()
		{
			var bar = CreateBar( GroupedNavigationBarBehaviorMode.Normal );
			var selected = new List<string>();
			var selectionChanged = new List<string>();
			// The new selection is read from the bar, since the event carries only the old value.
			bar.SelectedItemChanged += ( s, e ) => selected.Add( ( e.OldValue == null ? "none" : e.OldValue.Text ) + ">" + bar.SelectedItem.Text );
			bar.ItemSelectionChanged += ( s, e ) => selectionChanged.Add( e.Item.Text );

			Click( ItemOf( bar.Groups[ 0 ], 1 ) );
			Click( ItemOf( bar.Groups[ 2 ], 0 ) );

			Assert.Equal( new[] { "none>Item 0.1", "Item 0.1>Item 2.0" }, selected );
			Assert.Equal( new[] { "Item 0.1", "Item 2.0" }, selectionChanged );
			// Selection is held per bar, not per group: selecting in group 2 clears the item in
			// group 0.
			Assert.False( ItemOf( bar.Groups[ 0 ], 1 ).Selected );
			Assert.True( ItemOf( bar.Groups[ 2 ], 0 ).Selected );
		}

		[Fact]
		public void Items_ActionModeRaisesItemClickAndToggleModeFlipsSelection()
		{
			var bar = CreateBar( GroupedNavigationBarBehaviorMode.Normal );
			bar.ItemActionMode = GroupedNavigationBarItemActionMode.Action;
			var clicks = new List<string>();
			bar.ItemClick += ( s, e ) => clicks.Add( e.Item.Text );

			var item = ItemOf( bar.Groups[ 1 ], 2 );
			Click( item );
			Assert.Equal( new[] { "Item 1.2" }, clicks );
			// Action mode raises ItemClick without selecting anything.
			Assert.False( item.Selected );
			Assert.Null( bar.SelectedItem );

			bar.ItemActionMode = GroupedNavigationBarItemActionMode.Selection;
			Click( item );
			Click( ItemOf( bar.Groups[ 1 ], 0 ) );
			// In Selection mode, items in the same group stay selected side by side.
			Assert.True( item.Selected );
			Assert.True( ItemOf( bar.Groups[ 1 ], 0 ).Selected );
			Click( item );
			Assert.False( item.Selected );
			// Clicks in Selection mode toggle selection but raise no ItemClick.
			Assert.Single( clicks );

			var detached = new NavigationBarGroup { ContentControl = new NavigationBarGroupItemsContainer() };
			( (NavigationBarGroupItemsContainer)detached.ContentControl ).Items.Add( new NavigationBarItem( "Alone", null, null ) );
			// An item in a group that belongs to no bar still becomes selected when clicked.
			Click( ItemOf( detached, 0 ) );
			Assert.True( ItemOf( detached, 0 ).Selected );
		}

		[Fact]
		public void NormalMode_HitTestOverAnItemFindsThatItem()
		{
			var bar = CreateBar( GroupedNavigationBarBehaviorMode.Normal );
			using( var form = new Form() )
			{
				form.Controls.Add( bar );
				// Showing the form creates the handles and the layout that the coordinate
				// conversion and hit test rely on.
				form.Show();
				var item = ItemOf( bar.Groups[ 0 ], 1 );
				// Converts the point (2, 2) inside the item into the bar's client coordinates
				// through screen coordinates.
				NavigationBarHitTestResult hit = bar.HitTest( bar.PointToClient( item.PointToScreen( new System.Drawing.Point( 2, 2 ) ) ) );
				Assert.Equal( NavigationBarHitTestResultType.Item, hit.Type );
				Assert.Same( item, hit.Target );
			}
		}

		[Fact]
		public void Items_ExpandTipAppearsOnlyForCutText()
		{
			var bar = CreateBar( GroupedNavigationBarBehaviorMode.Normal );
			var form = new Form();
			form.Controls.Add( bar );
			form.Show();
			try
			{
				var shortItem = ItemOf( bar.Groups[ 0 ], 0 );
				var longItem = ItemOf( bar.Groups[ 0 ], 1 );
				// 80 wide characters cannot fit in a 200-pixel bar, so the text is cut.
				longItem.Text = new string( 'W', 80 );
				// Visible tips are counted before the test, because other open forms may already
				// hold some.
				int tipsBefore = Application.OpenForms.OfType<ScreenTipPopup>().Count( p => p.Visible );
				Call( shortItem, "OnMouseMove", new MouseEventArgs( MouseButtons.None, 0, 2, 2, 0 ) );
				Assert.Equal( tipsBefore, Application.OpenForms.OfType<ScreenTipPopup>().Count( p => p.Visible ) );
				Call( longItem, "OnMouseMove", new MouseEventArgs( MouseButtons.None, 0, 2, 2, 0 ) );
				Assert.Equal( tipsBefore + 1, Application.OpenForms.OfType<ScreenTipPopup>().Count( p => p.Visible ) );
				Call( longItem, "OnMouseLeave", EventArgs.Empty );
				// Leaving the item hides the tip again.
				Assert.Equal( tipsBefore, Application.OpenForms.OfType<ScreenTipPopup>().Count( p => p.Visible ) );
			}
			finally
			{
				form.Close();
			}
		}

		[Fact]
		public void OutlookMode_MinimizeMovesTheContentIntoThePopupAndRestoreBringsItBack()
		{
			var bar = CreateBar( GroupedNavigationBarBehaviorMode.Outlook );
			bar.MinimizeButtonVisible = true;
			var events = new List<bool>();
			bar.MinimizedChanged += ( s, e ) => events.Add( bar.Minimized );
			var caption = Descendants( bar ).OfType<NavigationBarCaption>().Single();
			var content = bar.ExpandedGroup.ContentControl;

			Click( caption.MinimizeButton );
			Assert.True( bar.Minimized );
			// Minimizing moves the expanded group's content control into the popup's child
			// control.
			Assert.IsType<NavigationBarOutlookMinimizedContentPopupChildControl>( content.Parent );

			Click( caption.MinimizeButton );
			Assert.False( bar.Minimized );
			// Restoring puts the content back under the bar.
			Assert.Same( bar, content.Parent );
			Assert.Equal( new[] { true, false }, events );

			bar.BehaviorMode = GroupedNavigationBarBehaviorMode.Normal;
			bar.Minimized = true;
			// Minimized stays false outside Outlook mode, and opening the minimized popup throws.
			Assert.False( bar.Minimized );
			Assert.Throws<InvalidOperationException>( () => bar.IsOutlookMinimizedContentPopupOpen = true );
		}

		[Fact]
		public void OutlookMode_OverflowMenuShowsFewerAndMoreButtons()
		{
			var bar = CreateBar( GroupedNavigationBarBehaviorMode.Outlook );
			bar.VisibleOutlookGroupHeadersCount = 2;
			var dropDown = Descendants( bar ).OfType<NavigationBarOutlookIconBarDropDown>().Single();
			var buttons = dropDown.PopupMenu.Items.OfType<NavigationBarOutlookPopupMenuButton>().ToList();
			// The texts come from the Strings resources for the current culture, so the assertion
			// expects the English ones.
			Assert.Equal( new[] { "Show More Buttons", "Show Fewer Buttons" }, buttons.Select( b => b.Text ) );
			Assert.Contains( dropDown.PopupMenu.Items, c => c is DropDown && c.Text == "Add or Remove Buttons" );

			// buttons[1] is "Show Fewer Buttons", which lowers the count from 2 to 1.
			Call( buttons[ 1 ], "OnClick", EventArgs.Empty );
			Assert.Equal( 1, bar.VisibleOutlookGroupHeadersCount );
			Call( buttons[ 0 ], "OnClick", EventArgs.Empty );
			Call( buttons[ 0 ], "OnClick", EventArgs.Empty );
			Call( buttons[ 0 ], "OnClick", EventArgs.Empty );
			// Three "Show More Buttons" clicks would reach 4, but the count stops at the group
			// count of 3.
			Assert.Equal( 3, bar.VisibleOutlookGroupHeadersCount );
			Assert.Throws<ArgumentException>( () => bar.VisibleOutlookGroupHeadersCount = 4 );
		}

		[Fact]
		public void OutlookMode_HiddenGroupLeavesTheIconBarAndTheHeaderCount()
		{
			var bar = CreateBar( GroupedNavigationBarBehaviorMode.Outlook );
			bar.VisibleOutlookGroupHeadersCount = 3;
			bar.Groups[ 1 ].Visible = false;
			Assert.Equal( 2, bar.VisibleGroupCount );
			// Hiding a group lowers the header count from 3 to 2, because only 2 groups remain
			// visible.
			Assert.Equal( 2, bar.VisibleOutlookGroupHeadersCount );
			Assert.Equal( 2, Descendants( bar ).OfType<NavigationBarOutlookIconBarHeaderButton>().Count() );
		}

		[Fact]
		public void CloseButtonHidesTheBarAndRaisesCloseButtonClick()
		{
			var bar = CreateBar( GroupedNavigationBarBehaviorMode.Normal );
			bar.CloseButtonVisible = true;
			// The bar has no parent, so Show sets its own Visible flag to true before the close
			// button clears it.
			bar.Show();
			int raised = 0;
			bar.CloseButtonClick += ( s, e ) => raised++;
			Click( Descendants( bar ).OfType<NavigationBarCaption>().Single().CloseButton );
			Assert.Equal( 1, raised );
			Assert.False( bar.Visible );
		}
	}
}
