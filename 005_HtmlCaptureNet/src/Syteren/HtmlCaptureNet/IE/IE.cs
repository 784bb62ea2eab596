/*
 * Declares managed views of three scriptable HTML objects (a browser window, a meta element and an
 * element style), so the rest of the program can read and drive a loaded page through COM
 * automation. Each interface is dispatch-only and each member carries a DispId, so a call becomes
 * an IDispatch::Invoke on that id rather than a vtable call. Strings cross as BSTRs and booleans
 * as VARIANT_BOOL. Loosely typed values cross as VARIANTs, and sub-objects come back as interface
 * pointers that the runtime wraps in callable wrappers. The window interface hands out its
 * document, its frames and related windows as further wrappers, so callers can step from one
 * object to the next.
 */
using System.Runtime.InteropServices;

namespace Syteren.HtmlCaptureNet.IE;

/// <summary>
/// Dispatch-only window object. Because InterfaceIsIDispatch routes every call by DispId, member
/// order here does not matter, but a wrong DispId reaches a different member or fails at call time.
/// The Guid is the interface id asked for when a COM object is cast to this type; if the object
/// does not support it, the cast throws.
/// </summary>
[ComImport]
[Guid("332C4427-26CB-11D0-B483-00C04FD90119")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
internal interface IHTMLWindow2
{
	/// <summary>
	/// Marshaled as an interface pointer, which the runtime wraps and casts to the declared type on
	/// return; the same casting applies to every Interface-marshaled getter below.
	/// </summary>
	[DispId(1125)]
	HtmlImage Image
	{
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(1125)]
		get;
	}

	/// <summary>
	/// The getter and setter reuse one DispId. The runtime tells them apart by sending a
	/// property-get or a property-put Invoke, so both attributes must carry the same number or
	/// reads and writes reach different members.
	/// </summary>
	[DispId(11)]
	string name
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(11)]
		get;
		[DispId(11)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	/// <summary>
	/// BStr marshaling copies the managed string into a newly allocated BSTR on set and back into a
	/// managed string on get, and the marshaler releases that native memory, so callers never free
	/// it.
	/// </summary>
	[DispId(1102)]
	string status
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1102)]
		get;
		[DispId(1102)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	/// <summary>
	/// Marshaled as IUnknown, so the result is a plain object wrapping the raw pointer; callers
	/// must cast it to whatever enumeration interface they expect before use.
	/// </summary>
	[DispId(1153)]
	object _newEnum
	{
		[return: MarshalAs(UnmanagedType.IUnknown)]
		[DispId(1153)]
		get;
	}

	/// <summary>
	/// Each int is sent as a 32-bit integer argument in the Invoke call; [In] marks it as not
	/// copied back, and the same holds for moveTo, resizeBy and resizeTo.
	/// </summary>
	[DispId(7)]
	void moveBy([In] int x, [In] int y);

	[DispId(6)]
	void moveTo([In] int x, [In] int y);

	[DispId(8)]
	void resizeBy([In] int x, [In] int y);

	[DispId(9)]
	void resizeTo([In] int x, [In] int y);

	/// <summary>
	/// These members lack PreserveSig, so a failing result from the object is raised as an
	/// exception rather than returned.
	/// </summary>
	[DispId(1105)]
	void alert([In][MarshalAs(UnmanagedType.BStr)] string message);

	/// <summary>
	/// VariantBool converts the VARIANT_BOOL result, where true is -1 and false is 0, into a
	/// managed bool.
	/// </summary>
	[DispId(1110)]
	[return: MarshalAs(UnmanagedType.VariantBool)]
	bool confirm(
		[In][MarshalAs(UnmanagedType.BStr)] string message);

	/// <summary>
	/// UnmanagedType.Struct on an object means VARIANT. The result may therefore be a string, null
	/// for an empty variant or DBNull for a null variant, and callers must check it before casting
	/// to string.
	/// </summary>
	[DispId(1111)]
	[return: MarshalAs(UnmanagedType.Struct)]
	object prompt(
		[In]
		[MarshalAs(UnmanagedType.BStr)]
		string message,
		[In]
		[MarshalAs(UnmanagedType.BStr)]
		string defstr);

	/// <summary>
	/// varArgIn and varOptions are ref parameters, so callers must pass variables rather than
	/// literals; a local set to null goes across as an empty variant.
	/// </summary>
	[DispId(1154)]
	[return: MarshalAs(UnmanagedType.Struct)]
	object showModalDialog(
		[In]
		[MarshalAs(UnmanagedType.BStr)]
		string dialog,
		[In]
		[MarshalAs(UnmanagedType.Struct)]
		ref object varArgIn,
		[In]
		[MarshalAs(UnmanagedType.Struct)]
		ref object varOptions);

	/// <summary>
	/// Both arguments go as BSTRs. The result is a VARIANT whose managed type depends on what the
	/// object returns, so it can be null.
	/// </summary>
	[DispId(1165)]
	[return: MarshalAs(UnmanagedType.Struct)]
	object execScript(
		[In]
		[MarshalAs(UnmanagedType.BStr)]
		string code,
		[In]
		[MarshalAs(UnmanagedType.BStr)]
		string language);

	/// <summary>
	/// self, window, top and parent all return this same window interface, which lets a caller step
	/// from one window object to another without a separate cast.
	/// </summary>
	[DispId(20)]
	IHTMLWindow2 self
	{
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(20)]
		get;
	}

	[DispId(22)]
	IHTMLWindow2 window
	{
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(22)]
		get;
	}

	/// <summary>
	/// The document arrives as an interface pointer wrapped and cast to IHTMLDocument2; the cast
	/// throws if the returned object does not support that interface.
	/// </summary>
	[DispId(1151)]
	IHTMLDocument2 document
	{
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(1151)]
		get;
	}

	/// <summary>
	/// A plain int with no MarshalAs, read from the result as a 32-bit integer; it is read-only
	/// because only a getter is declared.
	/// </summary>
	[DispId(1001)]
	int length
	{
		[DispId(1001)]
		get;
	}

	[DispId(21)]
	IHTMLWindow2 top
	{
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(21)]
		get;
	}

	[DispId(1157)]
	HtmlOption Option
	{
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(1157)]
		get;
	}

	[DispId(1156)]
	HtmlScreen screen
	{
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(1156)]
		get;
	}

	[DispId(1101)]
	string defaultStatus
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1101)]
		get;
		[DispId(1101)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	/// <summary>
	/// navigator and clientInformation have different DispIds but the same declared return type, so
	/// each is fetched by its own Invoke call.
	/// </summary>
	[DispId(5)]
	HTMLNavigator navigator
	{
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(5)]
		get;
	}

	/// <summary>
	/// The frames collection comes back typed as IHTMLFramesCollection2, not as a window.
	/// </summary>
	[DispId(1100)]
	IHTMLFramesCollection2 frames
	{
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(1100)]
		get;
	}

	[DispId(1161)]
	HTMLNavigator clientInformation
	{
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(1161)]
		get;
	}

	/// <summary>
	/// Read-only and converted from VARIANT_BOOL; no setter is declared, so assigning it does not
	/// compile.
	/// </summary>
	[DispId(23)]
	bool closed
	{
		[return: MarshalAs(UnmanagedType.VariantBool)]
		[DispId(23)]
		get;
	}

	/// <summary>
	/// The @ prefix lets the C# keyword event serve as the member name; dispatch uses only DispId
	/// 1152, so the spelling does not reach the object.
	/// </summary>
	[DispId(1152)]
	HtmlEvent @event
	{
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(1152)]
		get;
	}

	/// <summary>
	/// Marshaled as IDispatch rather than a typed interface, so it arrives as an untyped object
	/// that can only be used through late binding or a cast.
	/// </summary>
	[DispId(1169)]
	object external
	{
		[return: MarshalAs(UnmanagedType.IDispatch)]
		[DispId(1169)]
		get;
	}

	[DispId(2)]
	HtmlHistory history
	{
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(2)]
		get;
	}

	[DispId(14)]
	HtmlLocation location
	{
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(14)]
		get;
	}

	[DispId(1164)]
	object offscreenBuffering
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(1164)]
		get;
		[DispId(1164)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	/// <summary>
	/// The on* properties from here through onunload are read-write VARIANTs with negative DispIds.
	/// The negative values are ordinary ints, passed to Invoke unchanged, and must be copied
	/// exactly.
	/// </summary>
	[DispId(-2147412073)]
	object onbeforeunload
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147412073)]
		get;
		[DispId(-2147412073)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147412097)]
	object onblur
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147412097)]
		get;
		[DispId(-2147412097)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147412083)]
	object onerror
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147412083)]
		get;
		[DispId(-2147412083)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147412098)]
	object onfocus
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147412098)]
		get;
		[DispId(-2147412098)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147412099)]
	object onhelp
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147412099)]
		get;
		[DispId(-2147412099)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147412080)]
	object onload
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147412080)]
		get;
		[DispId(-2147412080)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147412076)]
	object onresize
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147412076)]
		get;
		[DispId(-2147412076)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147412081)]
	object onscroll
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147412081)]
		get;
		[DispId(-2147412081)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147412079)]
	object onunload
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147412079)]
		get;
		[DispId(-2147412079)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	/// <summary>
	/// Unlike parent and top, opener is a writable VARIANT rather than a typed window, so its
	/// getter may yield a wrapper, null or some other value that needs a type check.
	/// </summary>
	[DispId(4)]
	object opener
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(4)]
		get;
		[DispId(4)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(12)]
	IHTMLWindow2 parent
	{
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(12)]
		get;
	}

	[DispId(1159)]
	void blur();

	/// <summary>
	/// Takes the int id that setInterval returns.
	/// </summary>
	[DispId(1163)]
	void clearInterval([In] int timerID);

	/// <summary>
	/// Takes the int id that setTimeout returns.
	/// </summary>
	[DispId(1104)]
	void clearTimeout([In] int timerID);

	[DispId(3)]
	void close();

	[DispId(1158)]
	void focus();

	/// <summary>
	/// DispId 0 is the dispatch default member. pvarIndex is a ref VARIANT, so it can carry either
	/// a number or a string, and the caller must supply a variable.
	/// </summary>
	[DispId(0)]
	[return: MarshalAs(UnmanagedType.Struct)]
	object item(
		[In]
		[MarshalAs(UnmanagedType.Struct)]
		ref object pvarIndex);

	[DispId(25)]
	void navigate([In][MarshalAs(UnmanagedType.BStr)] string url);

	/// <summary>
	/// Arguments go in the order url, name, features, replace, with replace sent as VARIANT_BOOL;
	/// the new window comes back wrapped as this same interface.
	/// </summary>
	[DispId(13)]
	[return: MarshalAs(UnmanagedType.Interface)]
	IHTMLWindow2 open(
		[In]
		[MarshalAs(UnmanagedType.BStr)]
		string url,
		[In]
		[MarshalAs(UnmanagedType.BStr)]
		string name,
		[In]
		[MarshalAs(UnmanagedType.BStr)]
		string features,
		[In]
		[MarshalAs(UnmanagedType.VariantBool)]
		bool replace);

	[DispId(1160)]
	void scroll([In] int x, [In] int y);

	[DispId(1167)]
	void scrollBy([In] int x, [In] int y);

	[DispId(1168)]
	void scrollTo([In] int x, [In] int y);

	/// <summary>
	/// Returns an int timer id of the kind clearInterval takes. language is a ref VARIANT, so even
	/// a caller with no language to give must pass a variable, for example one holding null.
	/// </summary>
	[DispId(1173)]
	int setInterval(
		[In]
		[MarshalAs(UnmanagedType.BStr)]
		string expression,
		[In]
		int msec,
		[In]
		[MarshalAs(UnmanagedType.Struct)]
		ref object language);

	/// <summary>
	/// Same shape as setInterval; the returned int is the id clearTimeout takes.
	/// </summary>
	[DispId(1172)]
	int setTimeout(
		[In]
		[MarshalAs(UnmanagedType.BStr)]
		string expression,
		[In]
		int msec,
		[In]
		[MarshalAs(UnmanagedType.Struct)]
		ref object language);

	/// <summary>
	/// helpArg is passed by value as a VARIANT, unlike the ref VARIANT arguments of setTimeout and
	/// showModalDialog, so a literal or null can be passed directly here.
	/// </summary>
	[DispId(1155)]
	void showHelp(
		[In]
		[MarshalAs(UnmanagedType.BStr)]
		string helpURL,
		[In]
		[MarshalAs(UnmanagedType.Struct)]
		object helpArg,
		[In]
		[MarshalAs(UnmanagedType.BStr)]
		string features);

	/// <summary>
	/// Spelled toString in lower case, so it is a member separate from Object.ToString; calling it
	/// through this interface invokes DispId 1166 on the object rather than the managed override.
	/// </summary>
	[DispId(1166)]
	[return: MarshalAs(UnmanagedType.BStr)]
	string toString();
}

/// <summary>
/// Dispatch-only view of a meta element. All five properties are read-write BSTR strings; setting
/// one to null sends a null BSTR.
/// </summary>
[ComImport]
[Guid("3050F203-98B5-11CF-BB82-00AA00BDCE0B")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
internal interface IHTMLMetaElement
{
	/// <summary>
	/// This DispId is negative while the other four are small positive numbers; only the exact
	/// value matters to Invoke.
	/// </summary>
	[DispId(-2147418112)]
	string name
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147418112)]
		get;
		[DispId(-2147418112)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(1001)]
	string httpEquiv
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1001)]
		get;
		[DispId(1001)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(1002)]
	string content
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1002)]
		get;
		[DispId(1002)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(1003)]
	string url
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1003)]
		get;
		[DispId(1003)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(1013)]
	string charset
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1013)]
		get;
		[DispId(1013)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}
}

/// <summary>
/// Dispatch-only view of an element's inline style. Properties typed string cross as BSTRs, those
/// typed object cross as VARIANTs, and the pixel and pos properties are plain int and float. As
/// elsewhere in the file, each getter and setter pair shares one DispId.
/// </summary>
[ComImport]
[Guid("3050F25E-98B5-11CF-BB82-00AA00BDCE0B")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
internal interface IHTMLStyle
{
	/// <summary>
	/// The whole style is read or written as one BSTR here, separately from the per-property
	/// members below.
	/// </summary>
	[DispId(-2147413013)]
	string cssText
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413013)]
		get;
		[DispId(-2147413013)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	/// <summary>
	/// Lower-case toString is distinct from Object.ToString and reaches the object through this
	/// DispId.
	/// </summary>
	[DispId(-2147414104)]
	[return: MarshalAs(UnmanagedType.BStr)]
	string toString();

	/// <summary>
	/// color is a VARIANT rather than a string, so a value read here needs a type check before use;
	/// a written value is converted to the VARIANT type of whatever boxed value is given.
	/// </summary>
	[DispId(-2147413110)]
	object color
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413110)]
		get;
		[DispId(-2147413110)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413094)]
	string fontFamily
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413094)]
		get;
		[DispId(-2147413094)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	/// <summary>
	/// Example: assigning the string "12px" sends a BSTR variant, while assigning the int 12 sends
	/// a 32-bit integer variant; what the object makes of each is up to the object.
	/// </summary>
	[DispId(-2147413093)]
	object fontSize
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413093)]
		get;
		[DispId(-2147413093)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413088)]
	string fontStyle
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413088)]
		get;
		[DispId(-2147413088)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147418040)]
	string textAlign
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147418040)]
		get;
		[DispId(-2147418040)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413077)]
	string textDecoration
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413077)]
		get;
		[DispId(-2147413077)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413041)]
	string display
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413041)]
		get;
		[DispId(-2147413041)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413032)]
	string visibility
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413032)]
		get;
		[DispId(-2147413032)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413042)]
	string styleFloat
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413042)]
		get;
		[DispId(-2147413042)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413096)]
	string clear
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413096)]
		get;
		[DispId(-2147413096)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413106)]
	object lineHeight
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413106)]
		get;
		[DispId(-2147413106)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413080)]
	string background
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413080)]
		get;
		[DispId(-2147413080)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	/// <summary>
	/// -501 is a small negative DispId, unlike its neighbours, and is passed to Invoke unchanged
	/// like the rest.
	/// </summary>
	[DispId(-501)]
	object backgroundColor
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-501)]
		get;
		[DispId(-501)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413111)]
	string backgroundImage
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413111)]
		get;
		[DispId(-2147413111)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413079)]
	object backgroundPositionX
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413079)]
		get;
		[DispId(-2147413079)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413078)]
	object backgroundPositionY
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413078)]
		get;
		[DispId(-2147413078)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413067)]
	string backgroundAttachment
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413067)]
		get;
		[DispId(-2147413067)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413066)]
	string backgroundPosition
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413066)]
		get;
		[DispId(-2147413066)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413068)]
	string backgroundRepeat
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413068)]
		get;
		[DispId(-2147413068)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413104)]
	object letterSpacing
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413104)]
		get;
		[DispId(-2147413104)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413099)]
	object paddingRight
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413099)]
		get;
		[DispId(-2147413099)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413101)]
	string padding
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413101)]
		get;
		[DispId(-2147413101)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413020)]
	string clip
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413020)]
		get;
		[DispId(-2147413020)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413010)]
	string cursor
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413010)]
		get;
		[DispId(-2147413010)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413040)]
	string listStyleType
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413040)]
		get;
		[DispId(-2147413040)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413039)]
	string listStylePosition
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413039)]
		get;
		[DispId(-2147413039)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413038)]
	string listStyleImage
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413038)]
		get;
		[DispId(-2147413038)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413037)]
	string listStyle
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413037)]
		get;
		[DispId(-2147413037)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	/// <summary>
	/// strAttributeName goes as a BSTR and lFlags as a plain int passed through unchanged; the
	/// VARIANT result may come back null.
	/// </summary>
	[DispId(-2147417610)]
	[return: MarshalAs(UnmanagedType.Struct)]
	object getAttribute(
		[In]
		[MarshalAs(UnmanagedType.BStr)]
		string strAttributeName,
		[In]
		int lFlags);

	/// <summary>
	/// The VARIANT_BOOL result becomes a managed bool.
	/// </summary>
	[DispId(-2147417609)]
	[return: MarshalAs(UnmanagedType.VariantBool)]
	bool removeAttribute(
		[In]
		[MarshalAs(UnmanagedType.BStr)]
		string strAttributeName,
		[In]
		int lFlags);

	/// <summary>
	/// AttributeValue goes by value as a VARIANT, so any boxed managed value is converted to its
	/// variant type before the call.
	/// </summary>
	[DispId(-2147417611)]
	void setAttribute(
		[In]
		[MarshalAs(UnmanagedType.BStr)]
		string strAttributeName,
		[In]
		[MarshalAs(UnmanagedType.Struct)]
		object AttributeValue,
		[In]
		int lFlags);

	[DispId(-2147413064)]
	object verticalAlign
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413064)]
		get;
		[DispId(-2147413064)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147418106)]
	object height
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147418106)]
		get;
		[DispId(-2147418106)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413097)]
	object paddingLeft
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413097)]
		get;
		[DispId(-2147413097)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147418108)]
	object top
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147418108)]
		get;
		[DispId(-2147418108)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413108)]
	string textTransform
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413108)]
		get;
		[DispId(-2147413108)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413021)]
	object zIndex
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413021)]
		get;
		[DispId(-2147413021)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413075)]
	object marginTop
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413075)]
		get;
		[DispId(-2147413075)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413073)]
	object marginBottom
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413073)]
		get;
		[DispId(-2147413073)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413072)]
	object marginLeft
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413072)]
		get;
		[DispId(-2147413072)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413074)]
	object marginRight
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413074)]
		get;
		[DispId(-2147413074)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413076)]
	string margin
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413076)]
		get;
		[DispId(-2147413076)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413098)]
	object paddingBottom
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413098)]
		get;
		[DispId(-2147413098)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413100)]
	object paddingTop
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413100)]
		get;
		[DispId(-2147413100)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413035)]
	string pageBreakBefore
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413035)]
		get;
		[DispId(-2147413035)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413034)]
	string pageBreakAfter
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413034)]
		get;
		[DispId(-2147413034)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413030)]
	string filter
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413030)]
		get;
		[DispId(-2147413030)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413071)]
	string font
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413071)]
		get;
		[DispId(-2147413071)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413087)]
	string fontVariant
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413087)]
		get;
		[DispId(-2147413087)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413085)]
	string fontWeight
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413085)]
		get;
		[DispId(-2147413085)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147418109)]
	object left
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147418109)]
		get;
		[DispId(-2147418109)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413102)]
	string overflow
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413102)]
		get;
		[DispId(-2147413102)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413048)]
	string borderStyle
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413048)]
		get;
		[DispId(-2147413048)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413053)]
	string borderWidth
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413053)]
		get;
		[DispId(-2147413053)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413045)]
	string borderBottomStyle
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413045)]
		get;
		[DispId(-2147413045)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413046)]
	string borderRightStyle
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413046)]
		get;
		[DispId(-2147413046)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413044)]
	string borderLeftStyle
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413044)]
		get;
		[DispId(-2147413044)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413047)]
	string borderTopStyle
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413047)]
		get;
		[DispId(-2147413047)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413050)]
	object borderBottomWidth
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413050)]
		get;
		[DispId(-2147413050)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413051)]
	object borderRightWidth
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413051)]
		get;
		[DispId(-2147413051)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413049)]
	object borderLeftWidth
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413049)]
		get;
		[DispId(-2147413049)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413052)]
	object borderTopWidth
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413052)]
		get;
		[DispId(-2147413052)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413060)]
	string borderBottom
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413060)]
		get;
		[DispId(-2147413060)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413061)]
	string borderRight
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413061)]
		get;
		[DispId(-2147413061)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413059)]
	string borderLeft
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413059)]
		get;
		[DispId(-2147413059)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413062)]
	string borderTop
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413062)]
		get;
		[DispId(-2147413062)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413058)]
	string borderColor
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413058)]
		get;
		[DispId(-2147413058)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(-2147413055)]
	object borderBottomColor
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413055)]
		get;
		[DispId(-2147413055)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413056)]
	object borderRightColor
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413056)]
		get;
		[DispId(-2147413056)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413054)]
	object borderLeftColor
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413054)]
		get;
		[DispId(-2147413054)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413057)]
	object borderTopColor
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413057)]
		get;
		[DispId(-2147413057)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	/// <summary>
	/// The pixel properties are plain ints with no MarshalAs, sent as 32-bit integer variants, so a
	/// value written here is a whole number.
	/// </summary>
	[DispId(-2147414110)]
	int pixelWidth
	{
		[DispId(-2147414110)]
		get;
		[DispId(-2147414110)]
		set;
	}

	[DispId(-2147414109)]
	int pixelHeight
	{
		[DispId(-2147414109)]
		get;
		[DispId(-2147414109)]
		set;
	}

	[DispId(-2147414111)]
	int pixelLeft
	{
		[DispId(-2147414111)]
		get;
		[DispId(-2147414111)]
		set;
	}

	[DispId(-2147414112)]
	int pixelTop
	{
		[DispId(-2147414112)]
		get;
		[DispId(-2147414112)]
		set;
	}

	/// <summary>
	/// The pos properties are float, so they travel as 4-byte real variants and can hold fractional
	/// values, unlike the int pixel properties above.
	/// </summary>
	[DispId(-2147414106)]
	float posWidth
	{
		[DispId(-2147414106)]
		get;
		[DispId(-2147414106)]
		set;
	}

	[DispId(-2147414105)]
	float posHeight
	{
		[DispId(-2147414105)]
		get;
		[DispId(-2147414105)]
		set;
	}

	[DispId(-2147414107)]
	float posLeft
	{
		[DispId(-2147414107)]
		get;
		[DispId(-2147414107)]
		set;
	}

	[DispId(-2147414108)]
	float posTop
	{
		[DispId(-2147414108)]
		get;
		[DispId(-2147414108)]
		set;
	}

	/// <summary>
	/// Only a getter is declared, so C# rejects assignments to position through this interface.
	/// </summary>
	[DispId(-2147413022)]
	string position
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413022)]
		get;
	}

	[DispId(-2147413036)]
	string whiteSpace
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413036)]
		get;
		[DispId(-2147413036)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	/// <summary>
	/// width, like height, is a VARIANT and may read back as a string or a number.
	/// </summary>
	[DispId(-2147418107)]
	object width
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147418107)]
		get;
		[DispId(-2147418107)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413105)]
	object textIndent
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413105)]
		get;
		[DispId(-2147413105)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	[DispId(-2147413065)]
	object wordSpacing
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-2147413065)]
		get;
		[DispId(-2147413065)]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	/// <summary>
	/// The textDecoration flags are read-write VARIANT_BOOL values; each is set by its own Invoke,
	/// separate from the textDecoration string property.
	/// </summary>
	[DispId(-2147413089)]
	bool textDecorationNone
	{
		[return: MarshalAs(UnmanagedType.VariantBool)]
		[DispId(-2147413089)]
		get;
		[DispId(-2147413089)]
		[param: MarshalAs(UnmanagedType.VariantBool)]
		set;
	}

	[DispId(-2147413090)]
	bool textDecorationBlink
	{
		[return: MarshalAs(UnmanagedType.VariantBool)]
		[DispId(-2147413090)]
		get;
		[DispId(-2147413090)]
		[param: MarshalAs(UnmanagedType.VariantBool)]
		set;
	}

	[DispId(-2147413092)]
	bool textDecorationLineThrough
	{
		[return: MarshalAs(UnmanagedType.VariantBool)]
		[DispId(-2147413092)]
		get;
		[DispId(-2147413092)]
		[param: MarshalAs(UnmanagedType.VariantBool)]
		set;
	}

	[DispId(-2147413091)]
	bool textDecorationUnderline
	{
		[return: MarshalAs(UnmanagedType.VariantBool)]
		[DispId(-2147413091)]
		get;
		[DispId(-2147413091)]
		[param: MarshalAs(UnmanagedType.VariantBool)]
		set;
	}

	[DispId(-2147413043)]
	bool textDecorationOverline
	{
		[return: MarshalAs(UnmanagedType.VariantBool)]
		[DispId(-2147413043)]
		get;
		[DispId(-2147413043)]
		[param: MarshalAs(UnmanagedType.VariantBool)]
		set;
	}

	/// <summary>
	/// The last member; adding members below needs only a correct DispId, since order does not
	/// affect dispatch.
	/// </summary>
	[DispId(-2147413063)]
	string border
	{
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(-2147413063)]
		get;
		[DispId(-2147413063)]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}
}
