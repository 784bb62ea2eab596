/*
 * Opens a Windows Forms window holding a GroupedNavigationBar in the behavior mode named on the
 * command line, and prints every event the bar raises. CreateBar fills the bar with three groups
 * through AddGroup. AddGroup builds an items container per group, with round coloured icons from
 * Square. The Calendar and Tasks containers then get their own item and display modes instead of
 * the bar's. Outlook mode also gets a header count and a minimize button. An optional timer closes
 * the window, and Main returns 0 once Application.Run comes back.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SolviZa.Example
{
	/// <summary>
	/// A window with a grouped navigation bar of three groups. The first argument picks the mode
	/// (normal, accordion or outlook); "--exit-after N" closes the window after N seconds. Every
	/// event the bar raises is printed on standard output.
	/// </summary>
	static class Program
	{
		[STAThread]
		static int Main( string[] args )
		{
			GroupedNavigationBarBehaviorMode mode;
			// TryParse also accepts numbers such as "7" and case-insensitive names, so IsDefined
			// is needed to reject numbers outside the enum. Aliases such as "windows" parse to
			// Normal.
			if( args.Length == 0 || !Enum.TryParse( args[ 0 ], true, out mode ) || !Enum.IsDefined( typeof( GroupedNavigationBarBehaviorMode ), mode ) )
			{
				Console.Error.WriteLine( "usage: SolviZa.Example.exe normal|accordion|outlook [--exit-after SECONDS]" );
				return 2;
			}
			Application.EnableVisualStyles();
			Form form = new Form { Text = "SolviZa example: " + args[ 0 ].ToLowerInvariant(), ClientSize = new Size( 460, 420 ), StartPosition = FormStartPosition.Manual, Location = new Point( 20, 20 ) };
			GroupedNavigationBar bar = CreateBar( mode );
			bar.Dock = DockStyle.Left;
			form.Controls.Add( bar );
			// The option is searched for from index 0, but index 0 holds the mode, so only a later
			// position counts, and the option needs a value after it.
			int exitAfter = Array.IndexOf( args, "--exit-after" );
			if( exitAfter > 0 && exitAfter + 1 < args.Length )
			{
				// Seconds become milliseconds, so 5 gives 5000. A value that is not a whole number
				// makes int.Parse throw before the window opens.
				Timer timer = new Timer { Interval = int.Parse( args[ exitAfter + 1 ] ) * 1000 };
				// The timer is stopped first so that it does not tick again while the form closes.
				timer.Tick += delegate { timer.Stop(); form.Close(); };
				timer.Start();
			}
			Application.Run( form );
			return 0;
		}

		static GroupedNavigationBar CreateBar( GroupedNavigationBarBehaviorMode mode )
		{
			// The mode is set in the initializer, before any group is added.
			GroupedNavigationBar bar = new GroupedNavigationBar { Width = 220, Text = "Folders", BehaviorMode = mode };
			// Mail: radio selection (the bar's default), small images and text.
			AddGroup( bar, "Mail", Color.SteelBlue, null, "Inbox", "Sent Items", "Drafts", "A folder with a name much too long to fit" );
			// Calendar: each item acts on click, large images above the text.
			NavigationBarGroupItemsContainer calendar = AddGroup( bar, "Calendar", Color.SeaGreen, null, "Today", "This Week", "This Month" );
			calendar.UseParentActionMode = false;
			calendar.ItemActionMode = GroupedNavigationBarItemActionMode.Action;
			calendar.UseParentAppearanceSettings = false;
			calendar.ItemDisplayMode = GroupedNavigationBarItemDisplayMode.LargeImageTextVertical;
			// Tasks: items toggle on and off.
			NavigationBarGroupItemsContainer tasks = AddGroup( bar, "Tasks", Color.IndianRed, "Things to do", "Open", "Done", "Waiting" );
			tasks.UseParentActionMode = false;
			tasks.ItemActionMode = GroupedNavigationBarItemActionMode.Selection;

			if( mode == GroupedNavigationBarBehaviorMode.Outlook )
			{
				// Two of the three groups show as full headers; the tests show the count cannot
				// exceed the number of groups.
				bar.VisibleOutlookGroupHeadersCount = 2;
				bar.MinimizeButtonVisible = true;
				bar.MinimizedTitleText = "Folders";
			}
			else if( mode == GroupedNavigationBarBehaviorMode.Accordion )
				bar.ExpandedGroup = bar.Groups[ 0 ];

			bar.ItemClick += ( s, e ) => Console.WriteLine( "ItemClick: " + e.Item.Text );
			// The new value is read from the bar and the old one from the event, and Describe
			// prints "none" for null on either side.
			bar.SelectedItemChanged += ( s, e ) => Console.WriteLine( "SelectedItemChanged: " + Describe( bar.SelectedItem ) + " (was " + Describe( e.OldValue ) + ")" );
			bar.ItemSelectionChanged += ( s, e ) => Console.WriteLine( "ItemSelectionChanged: " + e.Item.Text + " selected=" + e.Item.Selected );
			bar.ExpandedGroupChanged += ( s, e ) => Console.WriteLine( "ExpandedGroupChanged: " + Describe( bar.ExpandedGroup ) + " (was " + Describe( e.OldValue ) + ")" );
			bar.GroupExpansionChanged += ( s, e ) => Console.WriteLine( "GroupExpansionChanged: " + e.Group.Title + " expanded=" + e.Group.Expanded );
			bar.MinimizedChanged += ( s, e ) => Console.WriteLine( "MinimizedChanged: minimized=" + bar.Minimized );
			bar.VisibleOutlookGroupHeadersCountChanged += ( s, e ) => Console.WriteLine( "VisibleOutlookGroupHeadersCountChanged: " + bar.VisibleOutlookGroupHeadersCount );
			return bar;
		}

		/// <summary>
		/// Returns the container so that the caller can give that group its own action or display
		/// mode after the group is added.
		/// </summary>
		static NavigationBarGroupItemsContainer AddGroup( GroupedNavigationBar bar, string title, Color color, string toolTip, params string[] items )
		{
			NavigationBarGroupItemsContainer container = new NavigationBarGroupItemsContainer();
			foreach( string text in items )
				container.Items.Add( new NavigationBarItem( text, Square( color, 16 ), Square( color, 32 ) ) );
			bar.Groups.Add( new NavigationBarGroup { Title = title, ToolTip = toolTip, SmallImage = Square( color, 16 ), LargeImage = Square( color, 24 ), ContentControl = container } );
			return container;
		}

		static Image Square( Color color, int size )
		{
			// Draws a filled circle on an otherwise empty bitmap. The 1-pixel inset and the
			// diameter of size - 3 keep the edge inside: for 16 pixels, the circle spans 13 pixels
			// from x = 1.
			Bitmap bitmap = new Bitmap( size, size );
			using( Graphics g = Graphics.FromImage( bitmap ) )
			using( Brush brush = new SolidBrush( color ) )
			{
				g.FillEllipse( brush, 1, 1, size - 3, size - 3 );
			}
			return bitmap;
		}

		/// <summary>
		/// Null means no item is selected, or none was before the change; it prints as "none".
		/// </summary>
		static string Describe( NavigationBarItem item )
		{
			return item == null ? "none" : item.Text;
		}

		/// <summary>
		/// Null means no group is the expanded one, or none was before the change.
		/// </summary>
		static string Describe( NavigationBarGroup group )
		{
			return group == null ? "none" : group.Title;
		}
	}
}
