/*
 * Keeps a static two-way table between names and small positive integer ids: list holds names in
 * insertion order and hash maps each name to its position plus one. The static constructor
 * preloads ids 1 through 191 through AddLanguage, which asserts in debug builds that each name
 * lands on its expected id. GetIndex looks names up and appends unknown ones, so later ids are
 * handed out at run time in first-seen order. GetString maps an id back to its name, and id 0
 * stands for null and is never stored.
 */
using System;
using System.Collections;

internal sealed class StringTable3
{
	/// <summary>
	/// Name-to-id lookup; every value equals that name's list position plus one, so it is only
	/// written together with list in GetIndex.
	/// </summary>
	static Hashtable hash = new Hashtable();
	/// <summary>
	/// Names in id order: the name for id n sits at index n - 1. Entries are only ever appended,
	/// never removed or reordered, which keeps issued ids stable.
	/// </summary>
	static ArrayList list = new ArrayList();
	/// <summary>
	/// Runs once before the first use of any static member, so GetString and GetIndex always see
	/// the preloaded entries. The order of the calls below is what fixes the ids: each call's
	/// expected id must equal the list count after its name is added.
	/// </summary>
	static StringTable3()
	{
		// GetIndex returns 0 for null without touching list or hash, so this call only checks that
		// null maps to 0, and the first real name below gets id 1.
		AddLanguage(0, null ); //the empty invalid value
		// Each name takes the next id in sequence; the literal first argument is only compared
		// against that id by the assert and does not choose the slot.
		AddLanguage(1, StringTable.ResolveString(-1508994503));
		AddLanguage(2, StringTable.ResolveString(-1508993568));
		AddLanguage(3, StringTable.ResolveString(-1508994527));
		AddLanguage(4, StringTable.ResolveString(-1508993641));
		AddLanguage(5, StringTable.ResolveString(-1508994090));
		AddLanguage(6, StringTable.ResolveString(-1508993640));
		AddLanguage(7, StringTable.ResolveString(-1508993570));
		AddLanguage(8, StringTable.ResolveString(-1508994085));
		AddLanguage(9, StringTable.ResolveString(-1508993650));
		AddLanguage(10, StringTable.ResolveString(-1508994097));
		AddLanguage(11, StringTable.ResolveString(-1508994054));
		AddLanguage(12, StringTable.ResolveString(-1508993770));
		AddLanguage(13, StringTable.ResolveString(-1508994071));
		AddLanguage(14, StringTable.ResolveString(-1508993613));
		AddLanguage(15, StringTable.ResolveString(-1508994146));
		AddLanguage(16, StringTable.ResolveString(-1508993628));
		AddLanguage(17, StringTable.ResolveString(-1508993622));
		AddLanguage(18, StringTable.ResolveString(-1508994164));
		AddLanguage(19, StringTable.ResolveString(-1508993701));
		AddLanguage(20, StringTable.ResolveString(-1508994117));
		AddLanguage(21, StringTable.ResolveString(-1508994132));
		AddLanguage(22, StringTable.ResolveString(-1508993716));
		AddLanguage(23, StringTable.ResolveString(-1508994224));
		AddLanguage(24, StringTable.ResolveString(-1508994233));
		AddLanguage(25, StringTable.ResolveString(-1508994230));
		AddLanguage(26, StringTable.ResolveString(-1508994177));
		AddLanguage(27, StringTable.ResolveString(-1508994196));
		AddLanguage(28, StringTable.ResolveString(-1508994288));
		AddLanguage(29, StringTable.ResolveString(-1508993577));
		AddLanguage(30, StringTable.ResolveString(-1508994278));
		AddLanguage(31, StringTable.ResolveString(-1508993674));
		// Id 21 appears a second time with the same string key as before. When the resolved name
		// is already in hash, GetIndex returns the stored id without appending, so the assert
		// expects 21 and the next new name still receives 32.
		AddLanguage(21, StringTable.ResolveString(-1508994132));
		AddLanguage(32, StringTable.ResolveString(-1508993594));
		AddLanguage(33, StringTable.ResolveString(-1508994252));
		AddLanguage(34, StringTable.ResolveString(-1508994265));
		AddLanguage(35, StringTable.ResolveString(-1508995882));
		AddLanguage(36, StringTable.ResolveString(-1508995903));
		AddLanguage(37, StringTable.ResolveString(-1508995843));
		AddLanguage(38, StringTable.ResolveString(-1508995857));
		AddLanguage(39, StringTable.ResolveString(-1508995938));
		AddLanguage(40, StringTable.ResolveString(-1508995958));
		AddLanguage(41, StringTable.ResolveString(-1508993158));
		AddLanguage(42, StringTable.ResolveString(-1508993176));
		AddLanguage(43, StringTable.ResolveString(-1508993228));
		AddLanguage(44, StringTable.ResolveString(-1508993224));
		AddLanguage(45, StringTable.ResolveString(-1508993233));
		AddLanguage(46, StringTable.ResolveString(-1508994851));
		AddLanguage(47, StringTable.ResolveString(-1508995911));
		AddLanguage(48, StringTable.ResolveString(-1508995922));
		AddLanguage(49, StringTable.ResolveString(-1508996001));
		AddLanguage(50, StringTable.ResolveString(-1508996018));
		AddLanguage(51, StringTable.ResolveString(-1508995974));
		AddLanguage(52, StringTable.ResolveString(-1508996079));
		AddLanguage(53, StringTable.ResolveString(-1508996093));
		AddLanguage(54, StringTable.ResolveString(-1508996035));
		AddLanguage(55, StringTable.ResolveString(-1508996050));
		AddLanguage(56, StringTable.ResolveString(-1508995621));
		AddLanguage(57, StringTable.ResolveString(-1508995637));
		AddLanguage(58, StringTable.ResolveString(-1508995611));
		AddLanguage(59, StringTable.ResolveString(-1508995690));
		AddLanguage(60, StringTable.ResolveString(-1508995699));
		AddLanguage(61, StringTable.ResolveString(-1508995656));
		AddLanguage(62, StringTable.ResolveString(-1508995669));
		AddLanguage(63, StringTable.ResolveString(-1508995772));
		AddLanguage(64, StringTable.ResolveString(-1508995727));
		AddLanguage(65, StringTable.ResolveString(-1508995732));
		AddLanguage(66, StringTable.ResolveString(-1508995809));
		AddLanguage(67, StringTable.ResolveString(-1508995831));
		AddLanguage(68, StringTable.ResolveString(-1508995781));
		AddLanguage(69, StringTable.ResolveString(-1508995369));
		AddLanguage(70, StringTable.ResolveString(-1508995385));
		AddLanguage(71, StringTable.ResolveString(-1508995343));
		AddLanguage(72, StringTable.ResolveString(-1508993276));
		AddLanguage(73, StringTable.ResolveString(-1508993268));
		AddLanguage(74, StringTable.ResolveString(-1508994584));
		AddLanguage(75, StringTable.ResolveString(-1508995057));
		AddLanguage(76, StringTable.ResolveString(-1508995018));
		AddLanguage(77, StringTable.ResolveString(-1508993210));
		AddLanguage(78, StringTable.ResolveString(-1508993196));
		AddLanguage(79, StringTable.ResolveString(-1508993185));
		AddLanguage(80, StringTable.ResolveString(-1508994612));
		AddLanguage(81, StringTable.ResolveString(-1508994569));
		AddLanguage(82, StringTable.ResolveString(-1508994562));
		AddLanguage(83, StringTable.ResolveString(-1508994591));
		AddLanguage(84, StringTable.ResolveString(-1508994672));
		AddLanguage(85, StringTable.ResolveString(-1508995354));
		AddLanguage(86, StringTable.ResolveString(-1508995351));
		AddLanguage(87, StringTable.ResolveString(-1508994761));
		AddLanguage(88, StringTable.ResolveString(-1508995440));
		AddLanguage(89, StringTable.ResolveString(-1508995454));
		AddLanguage(90, StringTable.ResolveString(-1508995407));
		AddLanguage(91, StringTable.ResolveString(-1508995411));
		AddLanguage(92, StringTable.ResolveString(-1508995515));
		AddLanguage(93, StringTable.ResolveString(-1508995466));
		AddLanguage(94, StringTable.ResolveString(-1508995463));
		AddLanguage(95, StringTable.ResolveString(-1508995488));
		AddLanguage(96, StringTable.ResolveString(-1508995555));
		AddLanguage(97, StringTable.ResolveString(-1508995529));
		AddLanguage(98, StringTable.ResolveString(-1508995540));
		AddLanguage(99, StringTable.ResolveString(-1508995112));
		AddLanguage(100, StringTable.ResolveString(-1508995128));
		AddLanguage(101, StringTable.ResolveString(-1508995103));
		AddLanguage(102, StringTable.ResolveString(-1508995181));
		AddLanguage(103, StringTable.ResolveString(-1508995196));
		AddLanguage(104, StringTable.ResolveString(-1508995191));
		AddLanguage(105, StringTable.ResolveString(-1508995141));
		AddLanguage(106, StringTable.ResolveString(-1508995244));
		AddLanguage(107, StringTable.ResolveString(-1508995237));
		AddLanguage(108, StringTable.ResolveString(-1508995252));
		AddLanguage(109, StringTable.ResolveString(-1508995208));
		AddLanguage(110, StringTable.ResolveString(-1508995308));
		AddLanguage(111, StringTable.ResolveString(-1508995304));
		AddLanguage(112, StringTable.ResolveString(-1508995326));
		AddLanguage(113, StringTable.ResolveString(-1508995276));
		AddLanguage(114, StringTable.ResolveString(-1508995266));
		AddLanguage(115, StringTable.ResolveString(-1508995296));
		AddLanguage(116, StringTable.ResolveString(-1508996906));
		AddLanguage(117, StringTable.ResolveString(-1508996928));
		AddLanguage(118, StringTable.ResolveString(-1508996880));
		AddLanguage(119, StringTable.ResolveString(-1508996895));
		AddLanguage(120, StringTable.ResolveString(-1508996972));
		AddLanguage(121, StringTable.ResolveString(-1508996987));
		AddLanguage(122, StringTable.ResolveString(-1508996940));
		AddLanguage(123, StringTable.ResolveString(-1508996935));
		AddLanguage(124, StringTable.ResolveString(-1508996960));
		AddLanguage(125, StringTable.ResolveString(-1508996949));
		AddLanguage(126, StringTable.ResolveString(-1508997032));
		AddLanguage(127, StringTable.ResolveString(-1508997045));
		AddLanguage(128, StringTable.ResolveString(-1508996997));
		AddLanguage(129, StringTable.ResolveString(-1508997012));
		AddLanguage(130, StringTable.ResolveString(-1508997090));
		AddLanguage(131, StringTable.ResolveString(-1508997106));
		AddLanguage(132, StringTable.ResolveString(-1508997081));
		AddLanguage(133, StringTable.ResolveString(-1508996656));
		AddLanguage(134, StringTable.ResolveString(-1508996669));
		AddLanguage(135, StringTable.ResolveString(-1508996612));
		AddLanguage(136, StringTable.ResolveString(-1508996626));
		AddLanguage(137, StringTable.ResolveString(-1508996712));
		AddLanguage(138, StringTable.ResolveString(-1508996725));
		AddLanguage(139, StringTable.ResolveString(-1508996703));
		AddLanguage(140, StringTable.ResolveString(-1508996781));
		AddLanguage(141, StringTable.ResolveString(-1508996786));
		AddLanguage(142, StringTable.ResolveString(-1508996741));
		AddLanguage(143, StringTable.ResolveString(-1508996842));
		AddLanguage(144, StringTable.ResolveString(-1508996858));
		AddLanguage(145, StringTable.ResolveString(-1508996802));
		AddLanguage(146, StringTable.ResolveString(-1508996821));
		AddLanguage(147, StringTable.ResolveString(-1508996412));
		AddLanguage(148, StringTable.ResolveString(-1508996353));
		AddLanguage(149, StringTable.ResolveString(-1508996374));
		AddLanguage(150, StringTable.ResolveString(-1508996478));
		AddLanguage(151, StringTable.ResolveString(-1508996433));
		AddLanguage(152, StringTable.ResolveString(-1508996530));
		AddLanguage(153, StringTable.ResolveString(-1508996484));
		AddLanguage(154, StringTable.ResolveString(-1508996498));
		AddLanguage(155, StringTable.ResolveString(-1508996589));
		AddLanguage(156, StringTable.ResolveString(-1508996601));
		AddLanguage(157, StringTable.ResolveString(-1508996598));
		AddLanguage(158, StringTable.ResolveString(-1508996552));
		AddLanguage(159, StringTable.ResolveString(-1508996567));
		AddLanguage(160, StringTable.ResolveString(-1508993690));
		AddLanguage(161, StringTable.ResolveString(-1508996136));
		// Same pattern as the repeat of 21: if the name is already stored, id 12 comes back, list
		// stays at 161 entries and the next new name becomes 162.
		AddLanguage(12, StringTable.ResolveString(-1508993770));
		AddLanguage(162, StringTable.ResolveString(-1508996152));
		AddLanguage(163, StringTable.ResolveString(-1508996098));
		AddLanguage(164, StringTable.ResolveString(-1508996202));
		AddLanguage(165, StringTable.ResolveString(-1508996219));
		AddLanguage(166, StringTable.ResolveString(-1508996169));
		AddLanguage(167, StringTable.ResolveString(-1508996189));
		AddLanguage(168, StringTable.ResolveString(-1508996258));
		AddLanguage(169, StringTable.ResolveString(-1508996279));
		AddLanguage(170, StringTable.ResolveString(-1508996230));
		AddLanguage(171, StringTable.ResolveString(-1508996335));
		AddLanguage(172, StringTable.ResolveString(-1508996341));
		AddLanguage(173, StringTable.ResolveString(-1508997931));
		AddLanguage(174, StringTable.ResolveString(-1508997951));
		AddLanguage(175, StringTable.ResolveString(-1508997889));
		AddLanguage(176, StringTable.ResolveString(-1508997920));
		AddLanguage(177, StringTable.ResolveString(-1508997987));
		AddLanguage(178, StringTable.ResolveString(-1508998003));
		// Another repeat, this time of id 11; list stays at 178 entries, so the following new name
		// takes 179.
		AddLanguage(11, StringTable.ResolveString(-1508994054));
		AddLanguage(179, StringTable.ResolveString(-1508997957));
		AddLanguage(180, StringTable.ResolveString(-1508997974));
		AddLanguage(181, StringTable.ResolveString(-1508998075));
		AddLanguage(182, StringTable.ResolveString(-1508998026));
		AddLanguage(183, StringTable.ResolveString(-1508998036));
		AddLanguage(184, StringTable.ResolveString(-1508998125));
		AddLanguage(185, StringTable.ResolveString(-1508998136));
		AddLanguage(186, StringTable.ResolveString(-1508998112));
		AddLanguage(187, StringTable.ResolveString(-1508997665));
		AddLanguage(188, StringTable.ResolveString(-1508997643));
		AddLanguage(189, StringTable.ResolveString(-1508997651));
		AddLanguage(190, StringTable.ResolveString(-1508997736));
		// Last preloaded entry. When every preloaded name is distinct, list holds 191 names after
		// the constructor, so the first unseen name passed to GetIndex at run time receives 192.
		AddLanguage(191, StringTable.ResolveString(-1508997707));
	}
	/// <summary>
	/// Has no state of its own; all data lives in the static fields, so every instance sees the
	/// same table.
	/// </summary>
	public StringTable3()
	{
	}

	/// <summary>
	/// Maps an id back to its name. Valid ids run from 1 to list.Count; 0, negative ids and ids
	/// never issued all return null, so a caller cannot tell an unknown id from the null entry.
	/// </summary>
	public static string GetString(int language)
	{
		//bounds check the language parameter
		if ((language > 0) && (language <= list.Count))
		{
			// Id n is stored at index n - 1 because id 0 has no slot; for example id 1 reads
			// list[0] and id 191 reads list[190].
			return (string)list[language - 1];
		}

		return null;
	}

	/// <summary>
	/// Returns the id for a name, registering the name if it is new. Lookup uses Hashtable key
	/// equality, which for strings is case-sensitive ordinal comparison, so names differing only in
	/// case get separate ids.
	/// </summary>
	public static int GetIndex(string language)
	{
		// Null never enters list or hash, since Hashtable rejects null keys in both Contains and
		// Add; 0 is the id reserved for it.
		if (language == null) return 0;
		// Known names return their stored id; this check also keeps hash.Add below from throwing
		// on a duplicate key.
		if (hash.Contains(language)) return (int)hash[language];
		// Append first, then read Count: the new name's index is Count - 1, so its id is Count.
		// Example: with 191 names stored, a new name goes to index 191 and gets id 192.
		list.Add(language);
		int result = list.Count;
		hash.Add(language, result);
		return result;
	}

	/// <summary>
	/// Registers a name during static construction and checks its position. validateId does not
	/// pick the slot; the name simply takes whatever id GetIndex returns. Debug.Assert only runs in
	/// builds with DEBUG defined, so in other builds a name landing on an unexpected id goes
	/// unreported.
	/// </summary>
	private static void AddLanguage(int validateId, string name)
	{
		//stores the language
		int validated = GetIndex(name);
		//this enforces the proper Ids in the code, so that way the language cannot be renumbered without breaking
		System.Diagnostics.Debug.Assert(validated == validateId);
	}
}
