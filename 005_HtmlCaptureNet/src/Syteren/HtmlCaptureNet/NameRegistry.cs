/*
 * Assigns small integer ids to attribute and node names and maps them back, so callers can switch
 * on numbers instead of comparing strings. Two static collections hold the mapping: an ArrayList
 * keeps the names in id order and a Hashtable maps each name to its id. The static constructor
 * seeds a fixed list of names before any other member runs, so the ids of those names depend only
 * on the order in which they are registered. GetId both looks up and registers, so asking for an
 * unknown name grows the table, while GetName only reads it. Id 0 stands for no name in both
 * directions.
 */
using System.Collections;

namespace Syteren.HtmlCaptureNet
{
	/// <summary>
	/// Class that holds the numeric ids of attribute and node names.
	/// </summary>
    internal sealed class NameRegistry
    {
        #region fields
            /// <summary>
            /// Maps each registered name to its id; it is also the lock object GetId uses to keep
            /// the lookup and the insertion together.
            /// </summary>
            private static System.Collections.Hashtable idsByName;
            /// <summary>
            /// Holds the names in id order: the name with id n sits at index n - 1, because GetId
            /// reads the id as the list count right after adding.
            /// </summary>
            private static System.Collections.ArrayList names;
        #endregion fields

        #region constructors and destructor
            /// <summary>
            /// 名前を登録して初期化します。
            /// Initializes this class by registering the names.
            /// </summary>
            static NameRegistry()
            {
                // Both collections must exist before the first Register call below, since Register
                // goes through GetId, which reads and writes them.
                NameRegistry.idsByName = new System.Collections.Hashtable();
                NameRegistry.names = new System.Collections.ArrayList();
                // A null name makes GetId return 0 without storing anything, so the list stays
                // empty and the first real name below receives id 1.
                NameRegistry.Register(0, null);
                // Register passes only the name to GetId, which numbers names by arrival order.
                // The number written in each call here matches the id actually assigned only while
                // every earlier call added exactly one new name. For example, after this call the
                // list holds one name and GetId has returned 1 for it.
                NameRegistry.Register(1, StringTable.ResolveString(-1508994503));
                NameRegistry.Register(2, StringTable.ResolveString(-1508993568));
                NameRegistry.Register(3, StringTable.ResolveString(-1508994527));
                NameRegistry.Register(4, StringTable.ResolveString(-1508993641));
                NameRegistry.Register(5, StringTable.ResolveString(-1508994090));
                NameRegistry.Register(6, StringTable.ResolveString(-1508993640));
                NameRegistry.Register(7, StringTable.ResolveString(-1508993570));
                NameRegistry.Register(8, StringTable.ResolveString(-1508994085));
                NameRegistry.Register(9, StringTable.ResolveString(-1508993650));
                NameRegistry.Register(10, StringTable.ResolveString(-1508994097));
                NameRegistry.Register(11, StringTable.ResolveString(-1508994054));
                NameRegistry.Register(12, StringTable.ResolveString(-1508993770));
                NameRegistry.Register(13, StringTable.ResolveString(-1508994071));
                NameRegistry.Register(14, StringTable.ResolveString(-1508993613));
                NameRegistry.Register(15, StringTable.ResolveString(-1508994146));
                NameRegistry.Register(16, StringTable.ResolveString(-1508993628));
                NameRegistry.Register(17, StringTable.ResolveString(-1508993622));
                NameRegistry.Register(18, StringTable.ResolveString(-1508994164));
                NameRegistry.Register(19, StringTable.ResolveString(-1508993701));
                NameRegistry.Register(20, StringTable.ResolveString(-1508994117));
                NameRegistry.Register(21, StringTable.ResolveString(-1508994132));
                NameRegistry.Register(22, StringTable.ResolveString(-1508993716));
                NameRegistry.Register(23, StringTable.ResolveString(-1508994224));
                NameRegistry.Register(24, StringTable.ResolveString(-1508994233));
                NameRegistry.Register(25, StringTable.ResolveString(-1508994230));
                NameRegistry.Register(26, StringTable.ResolveString(-1508994177));
                NameRegistry.Register(27, StringTable.ResolveString(-1508994196));
                NameRegistry.Register(28, StringTable.ResolveString(-1508994288));
                NameRegistry.Register(29, StringTable.ResolveString(-1508993577));
                NameRegistry.Register(30, StringTable.ResolveString(-1508994278));
                NameRegistry.Register(31, StringTable.ResolveString(-1508993674));
                // This key repeats the one used in the call numbered 21. If it resolves to the
                // same string, GetId finds it already present and returns its existing id without
                // adding anything, so the next new name still takes the next free position.
                NameRegistry.Register(21, StringTable.ResolveString(-1508994132));
                NameRegistry.Register(32, StringTable.ResolveString(-1508993594));
                NameRegistry.Register(33, StringTable.ResolveString(-1508994252));
                NameRegistry.Register(34, StringTable.ResolveString(-1508994265));
                NameRegistry.Register(35, StringTable.ResolveString(-1508995882));
                NameRegistry.Register(36, StringTable.ResolveString(-1508995903));
                NameRegistry.Register(37, StringTable.ResolveString(-1508995843));
                NameRegistry.Register(38, StringTable.ResolveString(-1508995857));
                NameRegistry.Register(39, StringTable.ResolveString(-1508995938));
                NameRegistry.Register(40, StringTable.ResolveString(-1508995958));
                NameRegistry.Register(41, StringTable.ResolveString(-1508993158));
                NameRegistry.Register(42, StringTable.ResolveString(-1508993176));
                NameRegistry.Register(43, StringTable.ResolveString(-1508993228));
                NameRegistry.Register(44, StringTable.ResolveString(-1508993224));
                NameRegistry.Register(45, StringTable.ResolveString(-1508993233));
                NameRegistry.Register(46, StringTable.ResolveString(-1508994851));
                NameRegistry.Register(47, StringTable.ResolveString(-1508995911));
                NameRegistry.Register(48, StringTable.ResolveString(-1508995922));
                NameRegistry.Register(49, StringTable.ResolveString(-1508996001));
                NameRegistry.Register(50, StringTable.ResolveString(-1508996018));
                NameRegistry.Register(51, StringTable.ResolveString(-1508995974));
                NameRegistry.Register(52, StringTable.ResolveString(-1508996079));
                NameRegistry.Register(53, StringTable.ResolveString(-1508996093));
                NameRegistry.Register(54, StringTable.ResolveString(-1508996035));
                NameRegistry.Register(55, StringTable.ResolveString(-1508996050));
                NameRegistry.Register(56, StringTable.ResolveString(-1508995621));
                NameRegistry.Register(57, StringTable.ResolveString(-1508995637));
                NameRegistry.Register(58, StringTable.ResolveString(-1508995611));
                NameRegistry.Register(59, StringTable.ResolveString(-1508995690));
                NameRegistry.Register(60, StringTable.ResolveString(-1508995699));
                NameRegistry.Register(61, StringTable.ResolveString(-1508995656));
                NameRegistry.Register(62, StringTable.ResolveString(-1508995669));
                NameRegistry.Register(63, StringTable.ResolveString(-1508995772));
                NameRegistry.Register(64, StringTable.ResolveString(-1508995727));
                NameRegistry.Register(65, StringTable.ResolveString(-1508995732));
                NameRegistry.Register(66, StringTable.ResolveString(-1508995809));
                NameRegistry.Register(67, StringTable.ResolveString(-1508995831));
                NameRegistry.Register(68, StringTable.ResolveString(-1508995781));
                NameRegistry.Register(69, StringTable.ResolveString(-1508995369));
                NameRegistry.Register(70, StringTable.ResolveString(-1508995385));
                NameRegistry.Register(71, StringTable.ResolveString(-1508995343));
                NameRegistry.Register(72, StringTable.ResolveString(-1508993276));
                NameRegistry.Register(73, StringTable.ResolveString(-1508993268));
                NameRegistry.Register(74, StringTable.ResolveString(-1508994584));
                NameRegistry.Register(75, StringTable.ResolveString(-1508995057));
                NameRegistry.Register(76, StringTable.ResolveString(-1508995018));
                NameRegistry.Register(77, StringTable.ResolveString(-1508993210));
                NameRegistry.Register(78, StringTable.ResolveString(-1508993196));
                NameRegistry.Register(79, StringTable.ResolveString(-1508993185));
                NameRegistry.Register(80, StringTable.ResolveString(-1508994612));
                NameRegistry.Register(81, StringTable.ResolveString(-1508994569));
                NameRegistry.Register(82, StringTable.ResolveString(-1508994562));
                NameRegistry.Register(83, StringTable.ResolveString(-1508994591));
                NameRegistry.Register(84, StringTable.ResolveString(-1508994672));
                NameRegistry.Register(85, StringTable.ResolveString(-1508995354));
                NameRegistry.Register(86, StringTable.ResolveString(-1508995351));
                NameRegistry.Register(87, StringTable.ResolveString(-1508994761));
                NameRegistry.Register(88, StringTable.ResolveString(-1508995440));
                NameRegistry.Register(89, StringTable.ResolveString(-1508995454));
                NameRegistry.Register(90, StringTable.ResolveString(-1508995407));
                NameRegistry.Register(91, StringTable.ResolveString(-1508995411));
                NameRegistry.Register(92, StringTable.ResolveString(-1508995515));
                NameRegistry.Register(93, StringTable.ResolveString(-1508995466));
                NameRegistry.Register(94, StringTable.ResolveString(-1508995463));
                NameRegistry.Register(95, StringTable.ResolveString(-1508995488));
                NameRegistry.Register(96, StringTable.ResolveString(-1508995555));
                NameRegistry.Register(97, StringTable.ResolveString(-1508995529));
                NameRegistry.Register(98, StringTable.ResolveString(-1508995540));
                NameRegistry.Register(99, StringTable.ResolveString(-1508995112));
                NameRegistry.Register(100, StringTable.ResolveString(-1508995128));
                NameRegistry.Register(101, StringTable.ResolveString(-1508995103));
                NameRegistry.Register(102, StringTable.ResolveString(-1508995181));
                NameRegistry.Register(103, StringTable.ResolveString(-1508995196));
                NameRegistry.Register(104, StringTable.ResolveString(-1508995191));
                NameRegistry.Register(105, StringTable.ResolveString(-1508995141));
                NameRegistry.Register(106, StringTable.ResolveString(-1508995244));
                NameRegistry.Register(107, StringTable.ResolveString(-1508995237));
                NameRegistry.Register(108, StringTable.ResolveString(-1508995252));
                NameRegistry.Register(109, StringTable.ResolveString(-1508995208));
                NameRegistry.Register(110, StringTable.ResolveString(-1508995308));
                NameRegistry.Register(111, StringTable.ResolveString(-1508995304));
                NameRegistry.Register(112, StringTable.ResolveString(-1508995326));
                NameRegistry.Register(113, StringTable.ResolveString(-1508995276));
                NameRegistry.Register(114, StringTable.ResolveString(-1508995266));
                NameRegistry.Register(115, StringTable.ResolveString(-1508995296));
                NameRegistry.Register(116, StringTable.ResolveString(-1508996906));
                NameRegistry.Register(117, StringTable.ResolveString(-1508996928));
                NameRegistry.Register(118, StringTable.ResolveString(-1508996880));
                NameRegistry.Register(119, StringTable.ResolveString(-1508996895));
                NameRegistry.Register(120, StringTable.ResolveString(-1508996972));
                NameRegistry.Register(121, StringTable.ResolveString(-1508996987));
                NameRegistry.Register(122, StringTable.ResolveString(-1508996940));
                NameRegistry.Register(123, StringTable.ResolveString(-1508996935));
                NameRegistry.Register(124, StringTable.ResolveString(-1508996960));
                NameRegistry.Register(125, StringTable.ResolveString(-1508996949));
                NameRegistry.Register(126, StringTable.ResolveString(-1508997032));
                NameRegistry.Register(127, StringTable.ResolveString(-1508997045));
                NameRegistry.Register(128, StringTable.ResolveString(-1508996997));
                NameRegistry.Register(129, StringTable.ResolveString(-1508997012));
                NameRegistry.Register(130, StringTable.ResolveString(-1508997090));
                NameRegistry.Register(131, StringTable.ResolveString(-1508997106));
                NameRegistry.Register(132, StringTable.ResolveString(-1508997081));
                NameRegistry.Register(133, StringTable.ResolveString(-1508996656));
                NameRegistry.Register(134, StringTable.ResolveString(-1508996669));
                NameRegistry.Register(135, StringTable.ResolveString(-1508996612));
                NameRegistry.Register(136, StringTable.ResolveString(-1508996626));
                NameRegistry.Register(137, StringTable.ResolveString(-1508996712));
                NameRegistry.Register(138, StringTable.ResolveString(-1508996725));
                NameRegistry.Register(139, StringTable.ResolveString(-1508996703));
                NameRegistry.Register(140, StringTable.ResolveString(-1508996781));
                NameRegistry.Register(141, StringTable.ResolveString(-1508996786));
                NameRegistry.Register(142, StringTable.ResolveString(-1508996741));
                NameRegistry.Register(143, StringTable.ResolveString(-1508996842));
                NameRegistry.Register(144, StringTable.ResolveString(-1508996858));
                NameRegistry.Register(145, StringTable.ResolveString(-1508996802));
                NameRegistry.Register(146, StringTable.ResolveString(-1508996821));
                NameRegistry.Register(147, StringTable.ResolveString(-1508996412));
                NameRegistry.Register(148, StringTable.ResolveString(-1508996353));
                NameRegistry.Register(149, StringTable.ResolveString(-1508996374));
                NameRegistry.Register(150, StringTable.ResolveString(-1508996478));
                NameRegistry.Register(151, StringTable.ResolveString(-1508996433));
                NameRegistry.Register(152, StringTable.ResolveString(-1508996530));
                NameRegistry.Register(153, StringTable.ResolveString(-1508996484));
                NameRegistry.Register(154, StringTable.ResolveString(-1508996498));
                NameRegistry.Register(155, StringTable.ResolveString(-1508996589));
                NameRegistry.Register(156, StringTable.ResolveString(-1508996601));
                NameRegistry.Register(157, StringTable.ResolveString(-1508996598));
                NameRegistry.Register(158, StringTable.ResolveString(-1508996552));
                NameRegistry.Register(159, StringTable.ResolveString(-1508996567));
                NameRegistry.Register(160, StringTable.ResolveString(-1508993690));
                NameRegistry.Register(161, StringTable.ResolveString(-1508996136));
                // This key repeats the one used in the call numbered 12; a matching string leaves
                // both collections unchanged.
                NameRegistry.Register(12, StringTable.ResolveString(-1508993770));
                NameRegistry.Register(162, StringTable.ResolveString(-1508996152));
                NameRegistry.Register(163, StringTable.ResolveString(-1508996098));
                NameRegistry.Register(164, StringTable.ResolveString(-1508996202));
                NameRegistry.Register(165, StringTable.ResolveString(-1508996219));
                NameRegistry.Register(166, StringTable.ResolveString(-1508996169));
                NameRegistry.Register(167, StringTable.ResolveString(-1508996189));
                NameRegistry.Register(168, StringTable.ResolveString(-1508996258));
                NameRegistry.Register(169, StringTable.ResolveString(-1508996279));
                NameRegistry.Register(170, StringTable.ResolveString(-1508996230));
                NameRegistry.Register(171, StringTable.ResolveString(-1508996335));
                NameRegistry.Register(172, StringTable.ResolveString(-1508996341));
                NameRegistry.Register(173, StringTable.ResolveString(-1508997931));
                NameRegistry.Register(174, StringTable.ResolveString(-1508997951));
                NameRegistry.Register(175, StringTable.ResolveString(-1508997889));
                NameRegistry.Register(176, StringTable.ResolveString(-1508997920));
                NameRegistry.Register(177, StringTable.ResolveString(-1508997987));
                NameRegistry.Register(178, StringTable.ResolveString(-1508998003));
                // This key repeats the one used in the call numbered 11; a matching string is
                // found by GetId and adds no new entry.
                NameRegistry.Register(11, StringTable.ResolveString(-1508994054));
                NameRegistry.Register(179, StringTable.ResolveString(-1508997957));
                NameRegistry.Register(180, StringTable.ResolveString(-1508997974));
                NameRegistry.Register(181, StringTable.ResolveString(-1508998075));
                NameRegistry.Register(182, StringTable.ResolveString(-1508998026));
                NameRegistry.Register(183, StringTable.ResolveString(-1508998036));
                NameRegistry.Register(184, StringTable.ResolveString(-1508998125));
                NameRegistry.Register(185, StringTable.ResolveString(-1508998136));
                NameRegistry.Register(186, StringTable.ResolveString(-1508998112));
                NameRegistry.Register(187, StringTable.ResolveString(-1508997665));
                NameRegistry.Register(188, StringTable.ResolveString(-1508997643));
                NameRegistry.Register(189, StringTable.ResolveString(-1508997651));
                NameRegistry.Register(190, StringTable.ResolveString(-1508997736));
                // After this call the registry holds the seeded names. Anything registered later
                // through GetId, such as an unknown attribute name passed to Node.SetAttribute,
                // takes the ids that follow them.
                NameRegistry.Register(191, StringTable.ResolveString(-1508997707));
            }
        #endregion constructors and destructor

        #region public  methods
            /// <summary>
            /// キーから文字列を取得します。
            /// A string will be acquired from the key.
            /// </summary>
            public static string GetName(int id)
            {
                // Valid ids run from 1 to names.Count. Zero, negative ids and ids never handed out
                // return null rather than throwing. For example, with 5 names stored, GetName(5)
                // returns names[4] and GetName(6) returns null.
                if (id > 0 && id <= NameRegistry.names.Count)
                {
                    // Only GetId adds to this list, and it adds only strings, so the element cast
                    // back here is a string.
                    return (string)NameRegistry.names[id - 1];
                }
                return null;
            }

            /// <summary>
            /// 文字列からキーを取得します。未登録の文字列は登録されます。
            /// A key will be acquired from the string. An unknown string will be registered.
            /// </summary>
            public static int GetId(string name)
            {
                // Null maps to 0, the id that GetName turns back into null, and is never stored.
                if (name == null)
                {
                    return 0;
                }
                // The lock covers the check, the add and the id read together, so two threads
                // registering the same new name cannot both add it or receive different ids.
                lock (NameRegistry.idsByName)
                {
                    // Hashtable compares string keys with ordinary case-sensitive equality, so
                    // names that differ only in case get separate ids.
                    if (!NameRegistry.idsByName.Contains(name))
                    {
                        // Appending first and then reading Count yields a 1-based id. With 4 names
                        // stored, a new name lands at index 4 and gets id 5, which matches
                        // GetName's id - 1 indexing.
                        NameRegistry.names.Add(name);
                        int id = NameRegistry.names.Count;
                        NameRegistry.idsByName.Add(name, id);
                        return id;
                    }
                    // A name that is already present returns its stored id and changes nothing, so
                    // repeated calls for one name always return the same id.
                    return (int)NameRegistry.idsByName[name];
                }
            }

            /// <summary>
            /// 名前を登録します。
            /// A name will be registered.
            /// </summary>
            private static void Register(int id, string name)
            {
                // The returned id is discarded; calling GetId is enough to store the name if it is
                // new.
                NameRegistry.GetId(name);
            }
        #endregion public  methods

    }
}
