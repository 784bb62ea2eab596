/// <summary>
/// Interns strings as one-based integer indexes. GetIndex returns the index a name already has, or
/// appends it and returns the new count; GetString maps an index back to its name. The static
/// constructor pre-registers a fixed list, so those names get indexes in registration order. Both
/// tables are static and shared by every caller, and looking up an unknown name grows them.
/// </summary>
internal sealed class StringTable2
{
	/// <summary>
	/// Name to index; a default Hashtable compares keys by exact string equality, so lookups are
	/// case-sensitive.
	/// </summary>
	private static global::System.Collections.Hashtable indexes;

	/// <summary>
	/// Names in insertion order; the name with index n sits at position n - 1, which GetString
	/// relies on.
	/// </summary>
	private static global::System.Collections.ArrayList names;

	/// <summary>
	/// The static constructor runs before the class is first used, so GetIndex and GetString always
	/// see the whole pre-registered list.
	/// </summary>
	static StringTable2()
	{
		global::System.Collections.Hashtable collection = new global::System.Collections.Hashtable();
		StringTable2.indexes = collection;
		global::System.Collections.ArrayList collection2 = new global::System.Collections.ArrayList();
		StringTable2.names = collection2;
		// GetIndex returns 0 for null without adding anything, so this leaves both tables empty
		// and reserves 0 as "no name".
		StringTable2.Register(0, null);
		// With the tables empty, this string becomes the first entry and receives index 1. Each
		// later new string receives the list count after it is appended, so entries 1 to 31 land
		// on matching indexes when the strings are distinct.
		StringTable2.Register(1, StringTable.ResolveString(-1508994503));
		StringTable2.Register(2, StringTable.ResolveString(-1508993568));
		StringTable2.Register(3, StringTable.ResolveString(-1508994527));
		StringTable2.Register(4, StringTable.ResolveString(-1508993641));
		StringTable2.Register(5, StringTable.ResolveString(-1508994090));
		StringTable2.Register(6, StringTable.ResolveString(-1508993640));
		StringTable2.Register(7, StringTable.ResolveString(-1508993570));
		StringTable2.Register(8, StringTable.ResolveString(-1508994085));
		StringTable2.Register(9, StringTable.ResolveString(-1508993650));
		StringTable2.Register(10, StringTable.ResolveString(-1508994097));
		StringTable2.Register(11, StringTable.ResolveString(-1508994054));
		StringTable2.Register(12, StringTable.ResolveString(-1508993770));
		StringTable2.Register(13, StringTable.ResolveString(-1508994071));
		StringTable2.Register(14, StringTable.ResolveString(-1508993613));
		StringTable2.Register(15, StringTable.ResolveString(-1508994146));
		StringTable2.Register(16, StringTable.ResolveString(-1508993628));
		StringTable2.Register(17, StringTable.ResolveString(-1508993622));
		StringTable2.Register(18, StringTable.ResolveString(-1508994164));
		StringTable2.Register(19, StringTable.ResolveString(-1508993701));
		StringTable2.Register(20, StringTable.ResolveString(-1508994117));
		StringTable2.Register(21, StringTable.ResolveString(-1508994132));
		StringTable2.Register(22, StringTable.ResolveString(-1508993716));
		StringTable2.Register(23, StringTable.ResolveString(-1508994224));
		StringTable2.Register(24, StringTable.ResolveString(-1508994233));
		StringTable2.Register(25, StringTable.ResolveString(-1508994230));
		StringTable2.Register(26, StringTable.ResolveString(-1508994177));
		StringTable2.Register(27, StringTable.ResolveString(-1508994196));
		StringTable2.Register(28, StringTable.ResolveString(-1508994288));
		StringTable2.Register(29, StringTable.ResolveString(-1508993577));
		StringTable2.Register(30, StringTable.ResolveString(-1508994278));
		// This string is the attribute Element2.ReadChildren reads first, and 31 is the code
		// Element2.SetCodedValue parses as a transform.
		StringTable2.Register(31, StringTable.ResolveString(-1508993674));
		// Same resolved string as the entry at 21, so GetIndex finds it and appends nothing. The
		// count stays 31, and the next new name still receives 32.
		StringTable2.Register(21, StringTable.ResolveString(-1508994132));
		StringTable2.Register(32, StringTable.ResolveString(-1508993594));
		StringTable2.Register(33, StringTable.ResolveString(-1508994252));
		StringTable2.Register(34, StringTable.ResolveString(-1508994265));
		StringTable2.Register(35, StringTable.ResolveString(-1508995882));
		StringTable2.Register(36, StringTable.ResolveString(-1508995903));
		StringTable2.Register(37, StringTable.ResolveString(-1508995843));
		StringTable2.Register(38, StringTable.ResolveString(-1508995857));
		StringTable2.Register(39, StringTable.ResolveString(-1508995938));
		StringTable2.Register(40, StringTable.ResolveString(-1508995958));
		StringTable2.Register(41, StringTable.ResolveString(-1508993158));
		StringTable2.Register(42, StringTable.ResolveString(-1508993176));
		StringTable2.Register(43, StringTable.ResolveString(-1508993228));
		StringTable2.Register(44, StringTable.ResolveString(-1508993224));
		StringTable2.Register(45, StringTable.ResolveString(-1508993233));
		StringTable2.Register(46, StringTable.ResolveString(-1508994851));
		StringTable2.Register(47, StringTable.ResolveString(-1508995911));
		StringTable2.Register(48, StringTable.ResolveString(-1508995922));
		StringTable2.Register(49, StringTable.ResolveString(-1508996001));
		StringTable2.Register(50, StringTable.ResolveString(-1508996018));
		StringTable2.Register(51, StringTable.ResolveString(-1508995974));
		StringTable2.Register(52, StringTable.ResolveString(-1508996079));
		StringTable2.Register(53, StringTable.ResolveString(-1508996093));
		StringTable2.Register(54, StringTable.ResolveString(-1508996035));
		StringTable2.Register(55, StringTable.ResolveString(-1508996050));
		StringTable2.Register(56, StringTable.ResolveString(-1508995621));
		StringTable2.Register(57, StringTable.ResolveString(-1508995637));
		StringTable2.Register(58, StringTable.ResolveString(-1508995611));
		StringTable2.Register(59, StringTable.ResolveString(-1508995690));
		StringTable2.Register(60, StringTable.ResolveString(-1508995699));
		StringTable2.Register(61, StringTable.ResolveString(-1508995656));
		StringTable2.Register(62, StringTable.ResolveString(-1508995669));
		StringTable2.Register(63, StringTable.ResolveString(-1508995772));
		StringTable2.Register(64, StringTable.ResolveString(-1508995727));
		StringTable2.Register(65, StringTable.ResolveString(-1508995732));
		StringTable2.Register(66, StringTable.ResolveString(-1508995809));
		StringTable2.Register(67, StringTable.ResolveString(-1508995831));
		StringTable2.Register(68, StringTable.ResolveString(-1508995781));
		StringTable2.Register(69, StringTable.ResolveString(-1508995369));
		StringTable2.Register(70, StringTable.ResolveString(-1508995385));
		StringTable2.Register(71, StringTable.ResolveString(-1508995343));
		StringTable2.Register(72, StringTable.ResolveString(-1508993276));
		StringTable2.Register(73, StringTable.ResolveString(-1508993268));
		StringTable2.Register(74, StringTable.ResolveString(-1508994584));
		StringTable2.Register(75, StringTable.ResolveString(-1508995057));
		StringTable2.Register(76, StringTable.ResolveString(-1508995018));
		StringTable2.Register(77, StringTable.ResolveString(-1508993210));
		StringTable2.Register(78, StringTable.ResolveString(-1508993196));
		StringTable2.Register(79, StringTable.ResolveString(-1508993185));
		StringTable2.Register(80, StringTable.ResolveString(-1508994612));
		StringTable2.Register(81, StringTable.ResolveString(-1508994569));
		StringTable2.Register(82, StringTable.ResolveString(-1508994562));
		StringTable2.Register(83, StringTable.ResolveString(-1508994591));
		StringTable2.Register(84, StringTable.ResolveString(-1508994672));
		StringTable2.Register(85, StringTable.ResolveString(-1508995354));
		StringTable2.Register(86, StringTable.ResolveString(-1508995351));
		StringTable2.Register(87, StringTable.ResolveString(-1508994761));
		StringTable2.Register(88, StringTable.ResolveString(-1508995440));
		StringTable2.Register(89, StringTable.ResolveString(-1508995454));
		StringTable2.Register(90, StringTable.ResolveString(-1508995407));
		StringTable2.Register(91, StringTable.ResolveString(-1508995411));
		StringTable2.Register(92, StringTable.ResolveString(-1508995515));
		StringTable2.Register(93, StringTable.ResolveString(-1508995466));
		StringTable2.Register(94, StringTable.ResolveString(-1508995463));
		StringTable2.Register(95, StringTable.ResolveString(-1508995488));
		StringTable2.Register(96, StringTable.ResolveString(-1508995555));
		StringTable2.Register(97, StringTable.ResolveString(-1508995529));
		StringTable2.Register(98, StringTable.ResolveString(-1508995540));
		StringTable2.Register(99, StringTable.ResolveString(-1508995112));
		StringTable2.Register(100, StringTable.ResolveString(-1508995128));
		StringTable2.Register(101, StringTable.ResolveString(-1508995103));
		StringTable2.Register(102, StringTable.ResolveString(-1508995181));
		StringTable2.Register(103, StringTable.ResolveString(-1508995196));
		StringTable2.Register(104, StringTable.ResolveString(-1508995191));
		StringTable2.Register(105, StringTable.ResolveString(-1508995141));
		StringTable2.Register(106, StringTable.ResolveString(-1508995244));
		StringTable2.Register(107, StringTable.ResolveString(-1508995237));
		StringTable2.Register(108, StringTable.ResolveString(-1508995252));
		StringTable2.Register(109, StringTable.ResolveString(-1508995208));
		StringTable2.Register(110, StringTable.ResolveString(-1508995308));
		StringTable2.Register(111, StringTable.ResolveString(-1508995304));
		StringTable2.Register(112, StringTable.ResolveString(-1508995326));
		StringTable2.Register(113, StringTable.ResolveString(-1508995276));
		StringTable2.Register(114, StringTable.ResolveString(-1508995266));
		StringTable2.Register(115, StringTable.ResolveString(-1508995296));
		StringTable2.Register(116, StringTable.ResolveString(-1508996906));
		StringTable2.Register(117, StringTable.ResolveString(-1508996928));
		StringTable2.Register(118, StringTable.ResolveString(-1508996880));
		StringTable2.Register(119, StringTable.ResolveString(-1508996895));
		StringTable2.Register(120, StringTable.ResolveString(-1508996972));
		StringTable2.Register(121, StringTable.ResolveString(-1508996987));
		StringTable2.Register(122, StringTable.ResolveString(-1508996940));
		StringTable2.Register(123, StringTable.ResolveString(-1508996935));
		StringTable2.Register(124, StringTable.ResolveString(-1508996960));
		StringTable2.Register(125, StringTable.ResolveString(-1508996949));
		StringTable2.Register(126, StringTable.ResolveString(-1508997032));
		StringTable2.Register(127, StringTable.ResolveString(-1508997045));
		StringTable2.Register(128, StringTable.ResolveString(-1508996997));
		StringTable2.Register(129, StringTable.ResolveString(-1508997012));
		StringTable2.Register(130, StringTable.ResolveString(-1508997090));
		StringTable2.Register(131, StringTable.ResolveString(-1508997106));
		StringTable2.Register(132, StringTable.ResolveString(-1508997081));
		StringTable2.Register(133, StringTable.ResolveString(-1508996656));
		StringTable2.Register(134, StringTable.ResolveString(-1508996669));
		StringTable2.Register(135, StringTable.ResolveString(-1508996612));
		StringTable2.Register(136, StringTable.ResolveString(-1508996626));
		StringTable2.Register(137, StringTable.ResolveString(-1508996712));
		StringTable2.Register(138, StringTable.ResolveString(-1508996725));
		StringTable2.Register(139, StringTable.ResolveString(-1508996703));
		StringTable2.Register(140, StringTable.ResolveString(-1508996781));
		StringTable2.Register(141, StringTable.ResolveString(-1508996786));
		StringTable2.Register(142, StringTable.ResolveString(-1508996741));
		StringTable2.Register(143, StringTable.ResolveString(-1508996842));
		StringTable2.Register(144, StringTable.ResolveString(-1508996858));
		StringTable2.Register(145, StringTable.ResolveString(-1508996802));
		StringTable2.Register(146, StringTable.ResolveString(-1508996821));
		StringTable2.Register(147, StringTable.ResolveString(-1508996412));
		StringTable2.Register(148, StringTable.ResolveString(-1508996353));
		StringTable2.Register(149, StringTable.ResolveString(-1508996374));
		StringTable2.Register(150, StringTable.ResolveString(-1508996478));
		StringTable2.Register(151, StringTable.ResolveString(-1508996433));
		StringTable2.Register(152, StringTable.ResolveString(-1508996530));
		StringTable2.Register(153, StringTable.ResolveString(-1508996484));
		StringTable2.Register(154, StringTable.ResolveString(-1508996498));
		StringTable2.Register(155, StringTable.ResolveString(-1508996589));
		StringTable2.Register(156, StringTable.ResolveString(-1508996601));
		StringTable2.Register(157, StringTable.ResolveString(-1508996598));
		StringTable2.Register(158, StringTable.ResolveString(-1508996552));
		StringTable2.Register(159, StringTable.ResolveString(-1508996567));
		// The second attribute Element2.ReadChildren reads; 160 is a code Element2.SetCodedValue
		// discards.
		StringTable2.Register(160, StringTable.ResolveString(-1508993690));
		StringTable2.Register(161, StringTable.ResolveString(-1508996136));
		// Repeats the string registered as 12 (the third attribute Element2.ReadChildren reads),
		// so nothing is appended and 162 still follows 161.
		StringTable2.Register(12, StringTable.ResolveString(-1508993770));
		StringTable2.Register(162, StringTable.ResolveString(-1508996152));
		StringTable2.Register(163, StringTable.ResolveString(-1508996098));
		StringTable2.Register(164, StringTable.ResolveString(-1508996202));
		StringTable2.Register(165, StringTable.ResolveString(-1508996219));
		StringTable2.Register(166, StringTable.ResolveString(-1508996169));
		StringTable2.Register(167, StringTable.ResolveString(-1508996189));
		StringTable2.Register(168, StringTable.ResolveString(-1508996258));
		StringTable2.Register(169, StringTable.ResolveString(-1508996279));
		StringTable2.Register(170, StringTable.ResolveString(-1508996230));
		StringTable2.Register(171, StringTable.ResolveString(-1508996335));
		StringTable2.Register(172, StringTable.ResolveString(-1508996341));
		StringTable2.Register(173, StringTable.ResolveString(-1508997931));
		StringTable2.Register(174, StringTable.ResolveString(-1508997951));
		// 175 is one of the three codes ElementStyleInfo.ParseDeclarations acts on; it fills the
		// computed field.
		StringTable2.Register(175, StringTable.ResolveString(-1508997889));
		StringTable2.Register(176, StringTable.ResolveString(-1508997920));
		StringTable2.Register(177, StringTable.ResolveString(-1508997987));
		StringTable2.Register(178, StringTable.ResolveString(-1508998003));
		// Repeats the string registered as 11, so the count is unchanged and the next name still
		// receives 179.
		StringTable2.Register(11, StringTable.ResolveString(-1508994054));
		StringTable2.Register(179, StringTable.ResolveString(-1508997957));
		StringTable2.Register(180, StringTable.ResolveString(-1508997974));
		StringTable2.Register(181, StringTable.ResolveString(-1508998075));
		StringTable2.Register(182, StringTable.ResolveString(-1508998026));
		// ElementStyleInfo.ParseDeclarations fills its declared field for code 183.
		StringTable2.Register(183, StringTable.ResolveString(-1508998036));
		StringTable2.Register(184, StringTable.ResolveString(-1508998125));
		StringTable2.Register(185, StringTable.ResolveString(-1508998136));
		StringTable2.Register(186, StringTable.ResolveString(-1508998112));
		StringTable2.Register(187, StringTable.ResolveString(-1508997665));
		StringTable2.Register(188, StringTable.ResolveString(-1508997643));
		StringTable2.Register(189, StringTable.ResolveString(-1508997651));
		// ElementStyleInfo.ParseDeclarations fills its visibility field for code 190.
		StringTable2.Register(190, StringTable.ResolveString(-1508997736));
		// Last entry; with three repeats adding nothing and the other strings distinct, 191 names
		// are stored, and the first unknown name looked up later receives 192.
		StringTable2.Register(191, StringTable.ResolveString(-1508997707));
	}

	public static string GetString(int index)
	{
		// Index 0 (the null case), negative values and values past the count return null; with 191
		// names, GetString(191) returns the last one and GetString(192) returns null.
		if (index <= 0 || index > StringTable2.names.Count)
		{
			return null;
		}
		// The stored index is one-based while the list is zero-based, hence the minus one.
		return (string)StringTable2.names[index - 1];
	}

	public static int GetIndex(string name)
	{
		// Null maps to 0, which GetString treats as no name.
		if (name == null)
		{
			return 0;
		}
		// A known name returns its index and changes nothing, so repeated lookups are stable.
		if (StringTable2.indexes.Contains(name))
		{
			return (int)StringTable2.indexes[name];
		}
		// An unknown name is appended, and the new count becomes its index: with 191 names stored,
		// the next new name gets 192. Names seen only once, such as an unrecognized style
		// property, stay in both tables from then on.
		StringTable2.names.Add(name);
		int count = StringTable2.names.Count;
		StringTable2.indexes.Add(name, count);
		return count;
	}

	/// <summary>
	/// Interns name through GetIndex, so the number it ends up with depends only on how many
	/// distinct names were added before it.
	/// </summary>
	private static void Register(int index, string name)
	{
		StringTable2.GetIndex(name);
	}
}
