/*
 * Declares the two COM interfaces that connect the capture code to the browser engine, and both
 * are dispatched by DispId. The capture code calls IWebBrowser2 to navigate, stop, size the view,
 * run commands and read the loaded document. The engine calls back into a DWebBrowserEvents2 sink
 * to report progress, navigation, errors and new-window requests.
 */
using System;
using System.Runtime.InteropServices;

namespace Syteren.HtmlCaptureNet.IE;

/// <summary>
/// The browser object's automation interface, called late-bound through IDispatch. Only the
/// members the capture code uses are declared; each carries the engine's DispId.
/// </summary>
[ComImport]
[Guid("D30C1661-CDAF-11D0-8A3E-00C04FC9E26E")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
internal interface IWebBrowser2
{
	/// <summary>
	/// Each ref object argument is marshalled as a VARIANT passed by reference, so callers must
	/// pass a boxed variable even when they have no value to give.
	/// </summary>
	[DispId(104)]
	void Navigate([MarshalAs(UnmanagedType.BStr)] string URL, ref object Flags, ref object TargetFrameName, ref object PostData, ref object Headers);

	[DispId(106)]
	void Stop();

	/// <summary>
	/// The document comes back as a raw IDispatch typed as object, so callers have to cast it or
	/// call it late-bound before they can use it.
	/// </summary>
	[DispId(203)]
	object Document
	{
		[return: MarshalAs(UnmanagedType.IDispatch)]
		[DispId(203)]
		get;
	}

	[DispId(208)]
	int Width { [DispId(208)] get; [DispId(208)] set; }

	[DispId(209)]
	int Height { [DispId(209)] get; [DispId(209)] set; }

	/// <summary>
	/// pvaIn is sent as a VARIANT. pvaOut is a bare pointer, so a caller that wants no output can
	/// pass IntPtr.Zero.
	/// </summary>
	[DispId(502)]
	void ExecWB(int cmdID, int cmdexecopt, [MarshalAs(UnmanagedType.Struct)] object pvaIn, IntPtr pvaOut);

	[DispId(551)]
	bool Silent { [DispId(551)] get; [DispId(551)] set; }
}

/// <summary>
/// The browser's event sink. The engine calls these through IDispatch::Invoke by DispId, so each
/// number must match the engine's; the order of the members does not matter.
/// </summary>
[ComImport]
[Guid("34A715A0-6587-11D0-924A-0020AFC7AC4D")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
internal interface DWebBrowserEvents2
{
	[DispId(102)] void StatusTextChange([MarshalAs(UnmanagedType.BStr)] string text);
	[DispId(108)] void ProgressChange(int current, int maximum);
	[DispId(105)] void CommandStateChange(long command, bool enable);
	[DispId(106)] void DownloadBegin();
	[DispId(104)] void DownloadComplete();
	[DispId(113)] void TitleChange([MarshalAs(UnmanagedType.BStr)] string text);
	[DispId(112)] void PropertyChange([MarshalAs(UnmanagedType.BStr)] string szProperty);
	/// <summary>
	/// Setting Cancel to true before returning stops the navigation before it starts.
	/// </summary>
	[DispId(250)] void BeforeNavigate2([MarshalAs(UnmanagedType.IDispatch)] object pDisp, ref object URL, ref object Flags, ref object TargetFrameName, ref object PostData, ref object Headers, ref bool Cancel);
	/// <summary>
	/// The sink can either hand back a browser object in ppDisp to host the new window, or set
	/// Cancel to block it.
	/// </summary>
	[DispId(251)] void NewWindow2([MarshalAs(UnmanagedType.IDispatch)] ref object ppDisp, ref bool Cancel);
	[DispId(252)] void NavigateComplete2([MarshalAs(UnmanagedType.IDispatch)] object pDisp, ref object URL);
	/// <summary>
	/// This can be raised once for each frame, and pDisp tells which browser object finished
	/// loading.
	/// </summary>
	[DispId(259)] void DocumentComplete([MarshalAs(UnmanagedType.IDispatch)] object pDisp, ref object URL);
	[DispId(253)] void OnQuit();
	[DispId(254)] void OnVisible(bool visible);
	[DispId(255)] void OnToolBar(bool toolBar);
	[DispId(256)] void OnMenuBar(bool menuBar);
	[DispId(257)] void OnStatusBar(bool statusBar);
	[DispId(258)] void OnFullScreen(bool fullScreen);
	[DispId(260)] void OnTheaterMode(bool theaterMode);
	[DispId(262)] void WindowSetResizable(bool resizable);
	[DispId(264)] void WindowSetLeft(int left);
	[DispId(265)] void WindowSetTop(int top);
	[DispId(266)] void WindowSetWidth(int width);
	[DispId(267)] void WindowSetHeight(int height);
	[DispId(263)] void WindowClosing(bool isChildWindow, ref bool cancel);
	[DispId(268)] void ClientToHostWindow(ref long cx, ref long cy);
	[DispId(269)] void SetSecureLockIcon(int secureLockIcon);
	[DispId(270)] void FileDownload(ref bool cancel);
	/// <summary>
	/// StatusCode arrives as a VARIANT, and setting Cancel to true suppresses the engine's own
	/// error page.
	/// </summary>
	[DispId(271)] void NavigateError([MarshalAs(UnmanagedType.IDispatch)] object pDisp, ref object URL, ref object TargetFrameName, ref object StatusCode, ref bool Cancel);
	[DispId(225)] void PrintTemplateInstantiation([MarshalAs(UnmanagedType.IDispatch)] object pDisp);
	[DispId(226)] void PrintTemplateTeardown([MarshalAs(UnmanagedType.IDispatch)] object pDisp);
	[DispId(227)] void UpdatePageStatus([MarshalAs(UnmanagedType.IDispatch)] object pDisp, ref object nPage, ref object fDone);
	[DispId(272)] void PrivacyImpactedStateChange(bool bImpacted);
	[DispId(273)] void NewWindow3([MarshalAs(UnmanagedType.IDispatch)] ref object pDisp, ref bool Cancel, uint dwFlags, [MarshalAs(UnmanagedType.BStr)] string bstrUrlContext, [MarshalAs(UnmanagedType.BStr)] string bstrUrl);
}
