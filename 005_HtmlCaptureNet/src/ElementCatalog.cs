/*
 * Keeps a process-wide two-way mapping between names and small integer ids. The static constructor
 * fills it once, and every instance shares it. GetId appends a name it has not seen to the names
 * list and records its 1-based position in idsByName, so an id is always the list index plus one.
 * GetName reverses that lookup. Register passes each resolved name to GetId in call order, so ids
 * follow the order in which names first appear. Instances carry only their own capture settings
 * and thumbnail options, which the constructor creates.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Text;
using Syteren.HtmlCaptureNet;

internal sealed class ElementCatalog {
	private IBrowser browser;
	private Status status;
	private Bitmap image;
	private Bitmap thumbnail;
	/// <summary>
	/// Maps each registered name to its id by exact string equality, so lookups are case-sensitive
	/// and whitespace-sensitive.
	/// </summary>
	private static Hashtable idsByName;
	/// <summary>
	/// Holds names in registration order, and the name with id n sits at index n - 1. It never
	/// holds null, because GetId returns before adding a null.
	/// </summary>
	private static ArrayList names;
	/// <summary>
	/// Runs once, before the class is first used. Both tables must exist before the first Register
	/// call, because GetId reads and writes them.
	/// </summary>
	static ElementCatalog()
	{
		idsByName = new Hashtable();
		names = new ArrayList();
		// For a null name GetId returns 0 and adds nothing, so this call leaves both tables empty
		// and the first real name below gets id 1.
		Register(0, null);
		// Each call appends the resolved name if it is new. Starting from empty tables, this first
		// name gets id 1, the next new name gets id 2, and so on.
		Register(1, StringTable.ResolveString(-1508994503));
		Register(2, StringTable.ResolveString(-1508993568));
		Register(3, StringTable.ResolveString(-1508994527));
		Register(4, StringTable.ResolveString(-1508993641));
		Register(5, StringTable.ResolveString(-1508994090));
		Register(6, StringTable.ResolveString(-1508993640));
		Register(7, StringTable.ResolveString(-1508993570));
		Register(8, StringTable.ResolveString(-1508994085));
		Register(9, StringTable.ResolveString(-1508993650));
		Register(10, StringTable.ResolveString(-1508994097));
		Register(11, StringTable.ResolveString(-1508994054));
		Register(12, StringTable.ResolveString(-1508993770));
		Register(13, StringTable.ResolveString(-1508994071));
		Register(14, StringTable.ResolveString(-1508993613));
		Register(15, StringTable.ResolveString(-1508994146));
		Register(16, StringTable.ResolveString(-1508993628));
		Register(17, StringTable.ResolveString(-1508993622));
		Register(18, StringTable.ResolveString(-1508994164));
		Register(19, StringTable.ResolveString(-1508993701));
		Register(20, StringTable.ResolveString(-1508994117));
		Register(21, StringTable.ResolveString(-1508994132));
		Register(22, StringTable.ResolveString(-1508993716));
		Register(23, StringTable.ResolveString(-1508994224));
		Register(24, StringTable.ResolveString(-1508994233));
		Register(25, StringTable.ResolveString(-1508994230));
		Register(26, StringTable.ResolveString(-1508994177));
		Register(27, StringTable.ResolveString(-1508994196));
		Register(28, StringTable.ResolveString(-1508994288));
		Register(29, StringTable.ResolveString(-1508993577));
		Register(30, StringTable.ResolveString(-1508994278));
		Register(31, StringTable.ResolveString(-1508993674));
		// If the resolved name is already present, GetId returns the stored id and appends
		// nothing, so the next new name still takes the next consecutive id.
		Register(21, StringTable.ResolveString(-1508994132));
		Register(32, StringTable.ResolveString(-1508993594));
		Register(33, StringTable.ResolveString(-1508994252));
		Register(34, StringTable.ResolveString(-1508994265));
		Register(35, StringTable.ResolveString(-1508995882));
		Register(36, StringTable.ResolveString(-1508995903));
		Register(37, StringTable.ResolveString(-1508995843));
		Register(38, StringTable.ResolveString(-1508995857));
		Register(39, StringTable.ResolveString(-1508995938));
		Register(40, StringTable.ResolveString(-1508995958));
		Register(41, StringTable.ResolveString(-1508993158));
		Register(42, StringTable.ResolveString(-1508993176));
		Register(43, StringTable.ResolveString(-1508993228));
		Register(44, StringTable.ResolveString(-1508993224));
		Register(45, StringTable.ResolveString(-1508993233));
		Register(46, StringTable.ResolveString(-1508994851));
		Register(47, StringTable.ResolveString(-1508995911));
		Register(48, StringTable.ResolveString(-1508995922));
		Register(49, StringTable.ResolveString(-1508996001));
		Register(50, StringTable.ResolveString(-1508996018));
		Register(51, StringTable.ResolveString(-1508995974));
		Register(52, StringTable.ResolveString(-1508996079));
		Register(53, StringTable.ResolveString(-1508996093));
		Register(54, StringTable.ResolveString(-1508996035));
		Register(55, StringTable.ResolveString(-1508996050));
		Register(56, StringTable.ResolveString(-1508995621));
		Register(57, StringTable.ResolveString(-1508995637));
		Register(58, StringTable.ResolveString(-1508995611));
		Register(59, StringTable.ResolveString(-1508995690));
		Register(60, StringTable.ResolveString(-1508995699));
		Register(61, StringTable.ResolveString(-1508995656));
		Register(62, StringTable.ResolveString(-1508995669));
		Register(63, StringTable.ResolveString(-1508995772));
		Register(64, StringTable.ResolveString(-1508995727));
		Register(65, StringTable.ResolveString(-1508995732));
		Register(66, StringTable.ResolveString(-1508995809));
		Register(67, StringTable.ResolveString(-1508995831));
		Register(68, StringTable.ResolveString(-1508995781));
		Register(69, StringTable.ResolveString(-1508995369));
		Register(70, StringTable.ResolveString(-1508995385));
		Register(71, StringTable.ResolveString(-1508995343));
		Register(72, StringTable.ResolveString(-1508993276));
		Register(73, StringTable.ResolveString(-1508993268));
		Register(74, StringTable.ResolveString(-1508994584));
		Register(75, StringTable.ResolveString(-1508995057));
		Register(76, StringTable.ResolveString(-1508995018));
		Register(77, StringTable.ResolveString(-1508993210));
		Register(78, StringTable.ResolveString(-1508993196));
		Register(79, StringTable.ResolveString(-1508993185));
		Register(80, StringTable.ResolveString(-1508994612));
		Register(81, StringTable.ResolveString(-1508994569));
		Register(82, StringTable.ResolveString(-1508994562));
		Register(83, StringTable.ResolveString(-1508994591));
		Register(84, StringTable.ResolveString(-1508994672));
		Register(85, StringTable.ResolveString(-1508995354));
		Register(86, StringTable.ResolveString(-1508995351));
		Register(87, StringTable.ResolveString(-1508994761));
		Register(88, StringTable.ResolveString(-1508995440));
		Register(89, StringTable.ResolveString(-1508995454));
		Register(90, StringTable.ResolveString(-1508995407));
		Register(91, StringTable.ResolveString(-1508995411));
		Register(92, StringTable.ResolveString(-1508995515));
		Register(93, StringTable.ResolveString(-1508995466));
		Register(94, StringTable.ResolveString(-1508995463));
		Register(95, StringTable.ResolveString(-1508995488));
		Register(96, StringTable.ResolveString(-1508995555));
		Register(97, StringTable.ResolveString(-1508995529));
		Register(98, StringTable.ResolveString(-1508995540));
		Register(99, StringTable.ResolveString(-1508995112));
		Register(100, StringTable.ResolveString(-1508995128));
		Register(101, StringTable.ResolveString(-1508995103));
		Register(102, StringTable.ResolveString(-1508995181));
		Register(103, StringTable.ResolveString(-1508995196));
		Register(104, StringTable.ResolveString(-1508995191));
		Register(105, StringTable.ResolveString(-1508995141));
		Register(106, StringTable.ResolveString(-1508995244));
		Register(107, StringTable.ResolveString(-1508995237));
		Register(108, StringTable.ResolveString(-1508995252));
		Register(109, StringTable.ResolveString(-1508995208));
		Register(110, StringTable.ResolveString(-1508995308));
		Register(111, StringTable.ResolveString(-1508995304));
		Register(112, StringTable.ResolveString(-1508995326));
		Register(113, StringTable.ResolveString(-1508995276));
		Register(114, StringTable.ResolveString(-1508995266));
		Register(115, StringTable.ResolveString(-1508995296));
		Register(116, StringTable.ResolveString(-1508996906));
		Register(117, StringTable.ResolveString(-1508996928));
		Register(118, StringTable.ResolveString(-1508996880));
		Register(119, StringTable.ResolveString(-1508996895));
		Register(120, StringTable.ResolveString(-1508996972));
		Register(121, StringTable.ResolveString(-1508996987));
		Register(122, StringTable.ResolveString(-1508996940));
		Register(123, StringTable.ResolveString(-1508996935));
		Register(124, StringTable.ResolveString(-1508996960));
		Register(125, StringTable.ResolveString(-1508996949));
		Register(126, StringTable.ResolveString(-1508997032));
		Register(127, StringTable.ResolveString(-1508997045));
		Register(128, StringTable.ResolveString(-1508996997));
		Register(129, StringTable.ResolveString(-1508997012));
		Register(130, StringTable.ResolveString(-1508997090));
		Register(131, StringTable.ResolveString(-1508997106));
		Register(132, StringTable.ResolveString(-1508997081));
		Register(133, StringTable.ResolveString(-1508996656));
		Register(134, StringTable.ResolveString(-1508996669));
		Register(135, StringTable.ResolveString(-1508996612));
		Register(136, StringTable.ResolveString(-1508996626));
		Register(137, StringTable.ResolveString(-1508996712));
		Register(138, StringTable.ResolveString(-1508996725));
		Register(139, StringTable.ResolveString(-1508996703));
		Register(140, StringTable.ResolveString(-1508996781));
		Register(141, StringTable.ResolveString(-1508996786));
		Register(142, StringTable.ResolveString(-1508996741));
		Register(143, StringTable.ResolveString(-1508996842));
		Register(144, StringTable.ResolveString(-1508996858));
		Register(145, StringTable.ResolveString(-1508996802));
		Register(146, StringTable.ResolveString(-1508996821));
		Register(147, StringTable.ResolveString(-1508996412));
		Register(148, StringTable.ResolveString(-1508996353));
		Register(149, StringTable.ResolveString(-1508996374));
		Register(150, StringTable.ResolveString(-1508996478));
		Register(151, StringTable.ResolveString(-1508996433));
		Register(152, StringTable.ResolveString(-1508996530));
		Register(153, StringTable.ResolveString(-1508996484));
		Register(154, StringTable.ResolveString(-1508996498));
		Register(155, StringTable.ResolveString(-1508996589));
		Register(156, StringTable.ResolveString(-1508996601));
		Register(157, StringTable.ResolveString(-1508996598));
		Register(158, StringTable.ResolveString(-1508996552));
		Register(159, StringTable.ResolveString(-1508996567));
		Register(160, StringTable.ResolveString(-1508993690));
		Register(161, StringTable.ResolveString(-1508996136));
		// This key was also registered earlier in this constructor, so this second registration
		// adds no entry and uses no id.
		Register(12, StringTable.ResolveString(-1508993770));
		Register(162, StringTable.ResolveString(-1508996152));
		Register(163, StringTable.ResolveString(-1508996098));
		Register(164, StringTable.ResolveString(-1508996202));
		Register(165, StringTable.ResolveString(-1508996219));
		Register(166, StringTable.ResolveString(-1508996169));
		Register(167, StringTable.ResolveString(-1508996189));
		Register(168, StringTable.ResolveString(-1508996258));
		Register(169, StringTable.ResolveString(-1508996279));
		Register(170, StringTable.ResolveString(-1508996230));
		Register(171, StringTable.ResolveString(-1508996335));
		Register(172, StringTable.ResolveString(-1508996341));
		Register(173, StringTable.ResolveString(-1508997931));
		Register(174, StringTable.ResolveString(-1508997951));
		Register(175, StringTable.ResolveString(-1508997889));
		Register(176, StringTable.ResolveString(-1508997920));
		Register(177, StringTable.ResolveString(-1508997987));
		Register(178, StringTable.ResolveString(-1508998003));
		// Another key repeated from earlier in this constructor; it leaves both tables and the
		// next id unchanged.
		Register(11, StringTable.ResolveString(-1508994054));
		Register(179, StringTable.ResolveString(-1508997957));
		Register(180, StringTable.ResolveString(-1508997974));
		Register(181, StringTable.ResolveString(-1508998075));
		Register(182, StringTable.ResolveString(-1508998026));
		Register(183, StringTable.ResolveString(-1508998036));
		Register(184, StringTable.ResolveString(-1508998125));
		Register(185, StringTable.ResolveString(-1508998136));
		Register(186, StringTable.ResolveString(-1508998112));
		Register(187, StringTable.ResolveString(-1508997665));
		Register(188, StringTable.ResolveString(-1508997643));
		Register(189, StringTable.ResolveString(-1508997651));
		Register(190, StringTable.ResolveString(-1508997736));
		// After this line, names.Count equals the number of distinct resolved names. If every new
		// name here is distinct, that count is 191, and the next unseen name passed to GetId gets
		// 192.
		Register(191, StringTable.ResolveString(-1508997707));
	}
	/// <summary>
	/// Per-instance state, created fresh by each constructor and never stored in the static tables.
	/// </summary>
	private CaptureSettings settings;
	private ThumbnailOptions thumbnailOptions;
	/// <summary>
	/// Gives each instance its own CaptureSettings and ThumbnailOptions without touching the shared
	/// name tables.
	/// </summary>
	public ElementCatalog()
	{
		settings = new CaptureSettings();
		thumbnailOptions = new ThumbnailOptions();
	}
	/// <summary>
	/// Returns the name for an id. Zero and negative ids return null, and so does any id above
	/// names.Count. Otherwise the name is at index value - 1, so GetName(1) returns the first name
	/// registered.
	/// </summary>
	public static string GetName(int value)
	{
		if (value <= 0)
			return null;
		// The range test runs before indexing, so an id one past the end returns null instead of
		// throwing.
		return (string)(((names.Count) < (value))?null:names[(value - 1)]);
	}
	/// <summary>
	/// Returns the id for a name and registers the name the first time it is seen. Null maps to 0,
	/// which GetName also treats as having no name.
	/// </summary>
	public static int GetId(string value)
	{
		if (value == null)
			return 0;
		// A known name returns its stored id, so repeated calls with the same string give the same
		// result and add no entries.
		if ((idsByName.Contains(value)))
			return (int)(idsByName[value]);
		string c;
		int result;
		c = value;
		// The name is appended first and Count is read afterwards. With 5 names stored, the new
		// one lands at index 5 and gets id 6, matching GetName's index-plus-one rule.
		names.Add(c);
		result = names.Count;
		// Hashtable.Add throws on a duplicate key, but that cannot happen here because the
		// Contains check above already returned for known names.
		idsByName.Add(c, result);
		return result;
	}
	/// <summary>
	/// Registers a name by passing it to GetId and discarding the returned id, so the order of
	/// Register calls alone sets the ids.
	/// </summary>
	private static void Register(int value, string value2)
	{
		GetId(value2);
		return;
	}
}
