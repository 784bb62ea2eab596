/*
 * Gives each distinct message string a positive integer id and turns ids back into strings, using
 * two static collections shared by every instance. The static constructor registers the message
 * set once, in order, through AddCode, which passes each string to GetOrAddId, so ids follow the
 * order of first registration. GetOrAddId either returns the id already recorded for a string or
 * appends the string to the list and records its 1-based position in the table. GetNameById reads
 * the list back by that id, returning null for anything outside the assigned range.
 */
using Syteren.HtmlCaptureNet;
using System;
using System.Collections;
using System.Drawing;

internal sealed class StringInterner
{
	private IBrowser mBrowser;
	private Status mStatus;
	private Bitmap mResultBitmap;
	private Bitmap mWorkBitmap;
	/// <summary>
	/// Starts with CaptureSettings defaults, such as an 800 by 600 viewport, a 1000 ms delay after
	/// loading and a 60000 ms load timeout.
	/// </summary>
	private CaptureSettings mSetting = new CaptureSettings();
	private ThumbnailOptions mThumbnailOptions = new ThumbnailOptions();
	/// <summary>
	/// Maps each registered message to its id. Hashtable compares string keys by value, so equal
	/// text from separate calls finds the same entry.
	/// </summary>
	private static Hashtable errorCodeTable = new Hashtable();
	/// <summary>
	/// Holds messages in the order they were first added; the message for id n sits at index n - 1.
	/// </summary>
	private static ArrayList errorCodeList = new ArrayList();

	static StringInterner()
	{
		// A null message makes GetOrAddId return 0 before touching either collection, so this call
		// stores nothing and the first non-null message below becomes id 1.
		AddCode(0, null);
		AddCode(1, StringTable.ResolveString(-1508994503));
		AddCode(2, StringTable.ResolveString(-1508993568));
		AddCode(3, StringTable.ResolveString(-1508994527));
		AddCode(4, StringTable.ResolveString(-1508993641));
		AddCode(5, StringTable.ResolveString(-1508994090));
		AddCode(6, StringTable.ResolveString(-1508993640));
		AddCode(7, StringTable.ResolveString(-1508993570));
		AddCode(8, StringTable.ResolveString(-1508994085));
		AddCode(9, StringTable.ResolveString(-1508993650));
		AddCode(10, StringTable.ResolveString(-1508994097));
		AddCode(11, StringTable.ResolveString(-1508994054));
		AddCode(12, StringTable.ResolveString(-1508993770));
		AddCode(13, StringTable.ResolveString(-1508994071));
		AddCode(14, StringTable.ResolveString(-1508993613));
		AddCode(15, StringTable.ResolveString(-1508994146));
		AddCode(16, StringTable.ResolveString(-1508993628));
		AddCode(17, StringTable.ResolveString(-1508993622));
		AddCode(18, StringTable.ResolveString(-1508994164));
		AddCode(19, StringTable.ResolveString(-1508993701));
		AddCode(20, StringTable.ResolveString(-1508994117));
		AddCode(21, StringTable.ResolveString(-1508994132));
		AddCode(22, StringTable.ResolveString(-1508993716));
		AddCode(23, StringTable.ResolveString(-1508994224));
		AddCode(24, StringTable.ResolveString(-1508994233));
		AddCode(25, StringTable.ResolveString(-1508994230));
		AddCode(26, StringTable.ResolveString(-1508994177));
		AddCode(27, StringTable.ResolveString(-1508994196));
		AddCode(28, StringTable.ResolveString(-1508994288));
		AddCode(29, StringTable.ResolveString(-1508993577));
		AddCode(30, StringTable.ResolveString(-1508994278));
		AddCode(31, StringTable.ResolveString(-1508993674));
		// This repeats the argument used for code 21 above. When it resolves to a string already
		// in the table, GetOrAddId returns the existing id and changes neither collection, so the
		// list does not grow.
		AddCode(21, StringTable.ResolveString(-1508994132));
		AddCode(32, StringTable.ResolveString(-1508993594));
		AddCode(33, StringTable.ResolveString(-1508994252));
		AddCode(34, StringTable.ResolveString(-1508994265));
		AddCode(35, StringTable.ResolveString(-1508995882));
		AddCode(36, StringTable.ResolveString(-1508995903));
		AddCode(37, StringTable.ResolveString(-1508995843));
		AddCode(38, StringTable.ResolveString(-1508995857));
		AddCode(39, StringTable.ResolveString(-1508995938));
		AddCode(40, StringTable.ResolveString(-1508995958));
		AddCode(41, StringTable.ResolveString(-1508993158));
		AddCode(42, StringTable.ResolveString(-1508993176));
		AddCode(43, StringTable.ResolveString(-1508993228));
		AddCode(44, StringTable.ResolveString(-1508993224));
		AddCode(45, StringTable.ResolveString(-1508993233));
		AddCode(46, StringTable.ResolveString(-1508994851));
		AddCode(47, StringTable.ResolveString(-1508995911));
		AddCode(48, StringTable.ResolveString(-1508995922));
		AddCode(49, StringTable.ResolveString(-1508996001));
		AddCode(50, StringTable.ResolveString(-1508996018));
		AddCode(51, StringTable.ResolveString(-1508995974));
		AddCode(52, StringTable.ResolveString(-1508996079));
		AddCode(53, StringTable.ResolveString(-1508996093));
		AddCode(54, StringTable.ResolveString(-1508996035));
		AddCode(55, StringTable.ResolveString(-1508996050));
		AddCode(56, StringTable.ResolveString(-1508995621));
		AddCode(57, StringTable.ResolveString(-1508995637));
		AddCode(58, StringTable.ResolveString(-1508995611));
		AddCode(59, StringTable.ResolveString(-1508995690));
		AddCode(60, StringTable.ResolveString(-1508995699));
		AddCode(61, StringTable.ResolveString(-1508995656));
		AddCode(62, StringTable.ResolveString(-1508995669));
		AddCode(63, StringTable.ResolveString(-1508995772));
		AddCode(64, StringTable.ResolveString(-1508995727));
		AddCode(65, StringTable.ResolveString(-1508995732));
		AddCode(66, StringTable.ResolveString(-1508995809));
		AddCode(67, StringTable.ResolveString(-1508995831));
		AddCode(68, StringTable.ResolveString(-1508995781));
		AddCode(69, StringTable.ResolveString(-1508995369));
		AddCode(70, StringTable.ResolveString(-1508995385));
		AddCode(71, StringTable.ResolveString(-1508995343));
		AddCode(72, StringTable.ResolveString(-1508993276));
		AddCode(73, StringTable.ResolveString(-1508993268));
		AddCode(74, StringTable.ResolveString(-1508994584));
		AddCode(75, StringTable.ResolveString(-1508995057));
		AddCode(76, StringTable.ResolveString(-1508995018));
		AddCode(77, StringTable.ResolveString(-1508993210));
		AddCode(78, StringTable.ResolveString(-1508993196));
		AddCode(79, StringTable.ResolveString(-1508993185));
		AddCode(80, StringTable.ResolveString(-1508994612));
		AddCode(81, StringTable.ResolveString(-1508994569));
		AddCode(82, StringTable.ResolveString(-1508994562));
		AddCode(83, StringTable.ResolveString(-1508994591));
		AddCode(84, StringTable.ResolveString(-1508994672));
		AddCode(85, StringTable.ResolveString(-1508995354));
		AddCode(86, StringTable.ResolveString(-1508995351));
		AddCode(87, StringTable.ResolveString(-1508994761));
		AddCode(88, StringTable.ResolveString(-1508995440));
		AddCode(89, StringTable.ResolveString(-1508995454));
		AddCode(90, StringTable.ResolveString(-1508995407));
		AddCode(91, StringTable.ResolveString(-1508995411));
		AddCode(92, StringTable.ResolveString(-1508995515));
		AddCode(93, StringTable.ResolveString(-1508995466));
		AddCode(94, StringTable.ResolveString(-1508995463));
		AddCode(95, StringTable.ResolveString(-1508995488));
		AddCode(96, StringTable.ResolveString(-1508995555));
		AddCode(97, StringTable.ResolveString(-1508995529));
		AddCode(98, StringTable.ResolveString(-1508995540));
		AddCode(99, StringTable.ResolveString(-1508995112));
		AddCode(100, StringTable.ResolveString(-1508995128));
		AddCode(101, StringTable.ResolveString(-1508995103));
		AddCode(102, StringTable.ResolveString(-1508995181));
		AddCode(103, StringTable.ResolveString(-1508995196));
		AddCode(104, StringTable.ResolveString(-1508995191));
		AddCode(105, StringTable.ResolveString(-1508995141));
		AddCode(106, StringTable.ResolveString(-1508995244));
		AddCode(107, StringTable.ResolveString(-1508995237));
		AddCode(108, StringTable.ResolveString(-1508995252));
		AddCode(109, StringTable.ResolveString(-1508995208));
		AddCode(110, StringTable.ResolveString(-1508995308));
		AddCode(111, StringTable.ResolveString(-1508995304));
		AddCode(112, StringTable.ResolveString(-1508995326));
		AddCode(113, StringTable.ResolveString(-1508995276));
		AddCode(114, StringTable.ResolveString(-1508995266));
		AddCode(115, StringTable.ResolveString(-1508995296));
		AddCode(116, StringTable.ResolveString(-1508996906));
		AddCode(117, StringTable.ResolveString(-1508996928));
		AddCode(118, StringTable.ResolveString(-1508996880));
		AddCode(119, StringTable.ResolveString(-1508996895));
		AddCode(120, StringTable.ResolveString(-1508996972));
		AddCode(121, StringTable.ResolveString(-1508996987));
		AddCode(122, StringTable.ResolveString(-1508996940));
		AddCode(123, StringTable.ResolveString(-1508996935));
		AddCode(124, StringTable.ResolveString(-1508996960));
		AddCode(125, StringTable.ResolveString(-1508996949));
		AddCode(126, StringTable.ResolveString(-1508997032));
		AddCode(127, StringTable.ResolveString(-1508997045));
		AddCode(128, StringTable.ResolveString(-1508996997));
		AddCode(129, StringTable.ResolveString(-1508997012));
		AddCode(130, StringTable.ResolveString(-1508997090));
		AddCode(131, StringTable.ResolveString(-1508997106));
		AddCode(132, StringTable.ResolveString(-1508997081));
		AddCode(133, StringTable.ResolveString(-1508996656));
		AddCode(134, StringTable.ResolveString(-1508996669));
		AddCode(135, StringTable.ResolveString(-1508996612));
		AddCode(136, StringTable.ResolveString(-1508996626));
		AddCode(137, StringTable.ResolveString(-1508996712));
		AddCode(138, StringTable.ResolveString(-1508996725));
		AddCode(139, StringTable.ResolveString(-1508996703));
		AddCode(140, StringTable.ResolveString(-1508996781));
		AddCode(141, StringTable.ResolveString(-1508996786));
		AddCode(142, StringTable.ResolveString(-1508996741));
		AddCode(143, StringTable.ResolveString(-1508996842));
		AddCode(144, StringTable.ResolveString(-1508996858));
		AddCode(145, StringTable.ResolveString(-1508996802));
		AddCode(146, StringTable.ResolveString(-1508996821));
		AddCode(147, StringTable.ResolveString(-1508996412));
		AddCode(148, StringTable.ResolveString(-1508996353));
		AddCode(149, StringTable.ResolveString(-1508996374));
		AddCode(150, StringTable.ResolveString(-1508996478));
		AddCode(151, StringTable.ResolveString(-1508996433));
		AddCode(152, StringTable.ResolveString(-1508996530));
		AddCode(153, StringTable.ResolveString(-1508996484));
		AddCode(154, StringTable.ResolveString(-1508996498));
		AddCode(155, StringTable.ResolveString(-1508996589));
		AddCode(156, StringTable.ResolveString(-1508996601));
		AddCode(157, StringTable.ResolveString(-1508996598));
		AddCode(158, StringTable.ResolveString(-1508996552));
		AddCode(159, StringTable.ResolveString(-1508996567));
		AddCode(160, StringTable.ResolveString(-1508993690));
		AddCode(161, StringTable.ResolveString(-1508996136));
		// Repeats the argument used for code 12; a string already registered keeps its first id
		// and adds no entry.
		AddCode(12, StringTable.ResolveString(-1508993770));
		AddCode(162, StringTable.ResolveString(-1508996152));
		AddCode(163, StringTable.ResolveString(-1508996098));
		AddCode(164, StringTable.ResolveString(-1508996202));
		AddCode(165, StringTable.ResolveString(-1508996219));
		AddCode(166, StringTable.ResolveString(-1508996169));
		AddCode(167, StringTable.ResolveString(-1508996189));
		AddCode(168, StringTable.ResolveString(-1508996258));
		AddCode(169, StringTable.ResolveString(-1508996279));
		AddCode(170, StringTable.ResolveString(-1508996230));
		AddCode(171, StringTable.ResolveString(-1508996335));
		AddCode(172, StringTable.ResolveString(-1508996341));
		AddCode(173, StringTable.ResolveString(-1508997931));
		AddCode(174, StringTable.ResolveString(-1508997951));
		AddCode(175, StringTable.ResolveString(-1508997889));
		AddCode(176, StringTable.ResolveString(-1508997920));
		AddCode(177, StringTable.ResolveString(-1508997987));
		AddCode(178, StringTable.ResolveString(-1508998003));
		// Repeats the argument used for code 11; as with the other repeats, a string already
		// present adds nothing.
		AddCode(11, StringTable.ResolveString(-1508994054));
		AddCode(179, StringTable.ResolveString(-1508997957));
		AddCode(180, StringTable.ResolveString(-1508997974));
		AddCode(181, StringTable.ResolveString(-1508998075));
		AddCode(182, StringTable.ResolveString(-1508998026));
		AddCode(183, StringTable.ResolveString(-1508998036));
		AddCode(184, StringTable.ResolveString(-1508998125));
		AddCode(185, StringTable.ResolveString(-1508998136));
		AddCode(186, StringTable.ResolveString(-1508998112));
		AddCode(187, StringTable.ResolveString(-1508997665));
		AddCode(188, StringTable.ResolveString(-1508997643));
		AddCode(189, StringTable.ResolveString(-1508997651));
		AddCode(190, StringTable.ResolveString(-1508997736));
		AddCode(191, StringTable.ResolveString(-1508997707));
	}

	public StringInterner()
	{
	}

	/// <summary>
	/// 指定したメッセージをテーブルに登録します。
	/// </summary>
	/// <param name="code">コード</param>
	/// <param name="message">メッセージ</param>
	private static void AddCode(int code, string message)
	{
		int index;
		// The resulting id comes only from GetOrAddId: it is the message's 1-based position when
		// first registered, whatever number is passed as code. The value is not stored here.
		index = GetOrAddId(message);
	}

	/// <summary>
	/// 指定したコードに対応するメッセージを取得します。
	/// </summary>
	/// <param name="code">メッセージを取得するコード</param>
	/// <returns>コードに対応するメッセージ</returns>
	public static string GetNameById(int code)
	{
		// Zero and negative ids have no message. Zero is also the id GetOrAddId returns for null,
		// so passing that result back here gives null again.
		if(code <= 0)
		{
			return null;
		}
		else if(code > errorCodeList.Count)
		{
			// Ids beyond the list's end have not been assigned yet. For example, with 180 messages
			// in the list, 181 returns null.
			return null;
		}
		else
		{
			// Converts the 1-based id to a 0-based index, so id 1 reads index 0.
			return (string)errorCodeList[code - 1];
		}
	}

	/// <summary>
	/// 指定した文字列に対応するコードを取得します。未登録の場合は登録します。
	/// </summary>
	/// <param name="message">コードを取得する文字列</param>
	/// <returns>文字列に対応するコード</returns>
	public static int GetOrAddId(string message)
	{
		// Null gets 0 without locking or storing anything. Because real ids start at 1, 0 never
		// belongs to a stored string.
		if(message == null)
		{
			return 0;
		}
		int code;
		// The lookup and the append happen under one lock. Without it, two threads adding the same
		// new string could both miss the check and create two entries with different ids, and the
		// list's count could fall out of step with the table.
		lock(errorCodeTable)
		{
			if(errorCodeTable.Contains(message))
			{
				// The stored value is boxed, so it is unboxed back to int here.
				code = (int)errorCodeTable[message];
			}
			else
			{
				// The string is appended before the count is read, so the count right after this
				// line is the new string's 1-based position.
				errorCodeList.Add(message);
				// For example, adding a string to a list of 5 makes the count 6, so the string
				// gets id 6 and is stored at index 5, where GetNameById(6) reads it.
				code = errorCodeList.Count;
				// Recording the id in the table means later calls with the same text take the
				// lookup branch and never append it a second time.
				errorCodeTable.Add(message, code);
			}
		}
		// Once assigned, an id stays fixed, because nothing shown removes or reorders entries in
		// either collection.
		return code;
	}
}
