/*
 * Gives typed access to a loaded HTML document. A document object cast to IHTMLDocument2 reaches
 * the body and parent window and takes markup through write and close. The same object cast to
 * IHTMLDocument3 gives the root element and lookup by tag name. Elements are then cast to
 * IHTMLElement, IHTMLElement2 or IHTMLBodyElement for their style, scroll sizes or scroll
 * attribute. Each cast queries the COM object for that interface's GUID and throws
 * InvalidCastException when the interface is not supported.
 */
using System.Collections;
using System.Runtime.InteropServices;

namespace Syteren.HtmlCaptureNet.IE;

// Document-object interfaces the capture code reads, declared dispatch-only. Their members carry
// no DispId, so each call is bound by the member's name through IDispatch::GetIDsOfNames; only the
// members the code uses are declared. Interfaces that appear only as property types of the window
// (image and option factories, screen, event, history, location, frames) declare no members.

[ComImport]
[Guid("332C4425-26CB-11D0-B483-00C04FD90119")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
internal interface IHTMLDocument2
{
	/// <summary>
	/// The body is typed as object, so it is reached by casting it to one of the element interfaces
	/// below.
	/// </summary>
	object body { [return: MarshalAs(UnmanagedType.Interface)] get; }

	IHTMLWindow2 parentWindow { [return: MarshalAs(UnmanagedType.Interface)] get; }

	/// <summary>
	/// The markup is passed as an object array marshaled to a SAFEARRAY of VARIANTs, so a single
	/// string goes in as a one-element array. close then ends the output stream that write opened.
	/// </summary>
	void write([MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_VARIANT)] object[] psarray);

	void close();
}

[ComImport]
[Guid("3050F485-98B5-11CF-BB82-00AA00BDCE0B")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
internal interface IHTMLDocument3
{
	object documentElement { [return: MarshalAs(UnmanagedType.Interface)] get; }

	IHTMLElementCollection getElementsByTagName([MarshalAs(UnmanagedType.BStr)] string v);
}

[ComImport]
[Guid("3050F1FF-98B5-11CF-BB82-00AA00BDCE0B")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
internal interface IHTMLElement
{
	IHTMLStyle style { [return: MarshalAs(UnmanagedType.Interface)] get; }
}

[ComImport]
[Guid("3050F434-98B5-11CF-BB82-00AA00BDCE0B")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
internal interface IHTMLElement2
{
	/// <summary>
	/// Both give the full extent of the content in pixels, including any part scrolled out of view.
	/// </summary>
	int scrollHeight { get; }

	int scrollWidth { get; }
}

[ComImport]
[Guid("3050F1D8-98B5-11CF-BB82-00AA00BDCE0B")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
internal interface IHTMLBodyElement
{
	/// <summary>
	/// This is the only settable member here. Assigning it changes the body's scroll attribute on
	/// the live page.
	/// </summary>
	string scroll { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }
}

/// <summary>Enumerated with foreach through the collection's _newEnum (DispId -4).</summary>
[ComImport]
[Guid("3050F21F-98B5-11CF-BB82-00AA00BDCE0B")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
internal interface IHTMLElementCollection : IEnumerable
{
	/// <summary>
	/// The new modifier hides IEnumerable's method, so foreach uses this dispatch member. Its
	/// IEnumVARIANT result is wrapped as an IEnumerator whose items arrive as object.
	/// </summary>
	[DispId(-4)]
	new IEnumerator GetEnumerator();
}

[ComImport]
[Guid("FECEAAA5-8405-11CF-8BA1-00AA00476DA6")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
internal interface HTMLNavigator
{
	string appVersion { [return: MarshalAs(UnmanagedType.BStr)] get; }
}

[ComImport]
[Guid("332C4426-26CB-11D0-B483-00C04FD90119")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
internal interface IHTMLFramesCollection2
{
}

[ComImport]
[Guid("3050F38E-98B5-11CF-BB82-00AA00BDCE0B")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
internal interface HtmlImage
{
}

[ComImport]
[Guid("3050F38C-98B5-11CF-BB82-00AA00BDCE0B")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
internal interface HtmlOption
{
}

[ComImport]
[Guid("3050F35C-98B5-11CF-BB82-00AA00BDCE0B")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
internal interface HtmlScreen
{
}

[ComImport]
[Guid("3050F32D-98B5-11CF-BB82-00AA00BDCE0B")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
internal interface HtmlEvent
{
}

[ComImport]
[Guid("FECEAAA2-8405-11CF-8BA1-00AA00476DA6")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
internal interface HtmlHistory
{
}

[ComImport]
[Guid("163BB1E0-6E00-11CF-837A-48DC04C10000")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
internal interface HtmlLocation
{
}
