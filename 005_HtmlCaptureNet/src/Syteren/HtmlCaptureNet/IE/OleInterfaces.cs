/*
 * Lets managed code take part in OLE embedding. IOleObject hands an object its client site and
 * runs verbs. The in-place site and object interfaces negotiate activation and placement.
 * IViewObject draws into a device context, and IPersistStreamInit loads content from a stream. The
 * rest are callbacks an embedded object asks its host for. PreserveSig members return the raw
 * HRESULT as an int, so success codes such as S_FALSE (1) survive and failures do not throw.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace Syteren.HtmlCaptureNet.IE;

// The OLE embedding and hosting interfaces the browser classes implement or call, in the form
// their explicit implementations and calls use. These are vtable (IUnknown) interfaces: the member
// order follows the native definition, and a base interface's methods are declared again at the
// top because COM interop does not inherit slots. Where only the leading members are needed, the
// later ones are left out; nothing here calls past them.

[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
[Guid("00000114-0000-0000-C000-000000000046")]
internal interface IOleWindow
{
	/// <summary>
	/// phwnd is passed by ref, so the caller supplies an IntPtr that the callee overwrites with the
	/// window handle on success.
	/// </summary>
	[PreserveSig]
	int GetWindow(ref IntPtr phwnd);

	[PreserveSig]
	int ContextSensitiveHelp([MarshalAs(UnmanagedType.Bool)] bool fEnterMode);
}

[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
[Guid("00000119-0000-0000-C000-000000000046")]
internal interface IOleInPlaceSite
{
	[PreserveSig]
	int GetWindow(ref IntPtr phwnd);

	[PreserveSig]
	int ContextSensitiveHelp([MarshalAs(UnmanagedType.Bool)] bool fEnterMode);

	/// <summary>
	/// Returning S_OK (0) allows in-place activation, and S_FALSE (1) refuses it.
	/// </summary>
	[PreserveSig]
	int CanInPlaceActivate();

	[PreserveSig]
	int OnInPlaceActivate();

	[PreserveSig]
	int OnUIActivate();

	/// <summary>
	/// The site returns its frame and document window objects and writes the position and clip
	/// rectangles into the two refs. lpFrameInfo stays a raw pointer to a frame-info structure the
	/// site fills, so its layout is not marshaled here.
	/// </summary>
	[PreserveSig]
	int GetWindowContext([MarshalAs(UnmanagedType.Interface)] out IOleInPlaceFrame ppFrame, [MarshalAs(UnmanagedType.Interface)] out IOleInPlaceUIWindow ppDoc, ref NativeMethods.NativeRect lprcPosRect, ref NativeMethods.NativeRect lprcClipRect, IntPtr lpFrameInfo);

	[PreserveSig]
	int Scroll(ref NativeMethods.NativeScrollInfo scrollExtant);

	[PreserveSig]
	int OnUIDeactivate([MarshalAs(UnmanagedType.Bool)] bool fUndoable);

	[PreserveSig]
	int OnInPlaceDeactivate();

	[PreserveSig]
	int DiscardUndoState();

	[PreserveSig]
	int DeactivateAndUndo();

	[PreserveSig]
	int OnPosRectChange(ref NativeMethods.NativeRect lprcPosRect);
}

[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
[Guid("00000115-0000-0000-C000-000000000046")]
internal interface IOleInPlaceUIWindow
{
	[PreserveSig]
	int GetWindow(ref IntPtr phwnd);

	[PreserveSig]
	int ContextSensitiveHelp([MarshalAs(UnmanagedType.Bool)] bool fEnterMode);
}

[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
[Guid("00000116-0000-0000-C000-000000000046")]
internal interface IOleInPlaceFrame
{
	[PreserveSig]
	int GetWindow(ref IntPtr phwnd);

	[PreserveSig]
	int ContextSensitiveHelp([MarshalAs(UnmanagedType.Bool)] bool fEnterMode);
}

[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
[Guid("00000117-0000-0000-C000-000000000046")]
internal interface IOleInPlaceActiveObject
{
	[PreserveSig]
	int GetWindow(ref IntPtr phwnd);

	[PreserveSig]
	int ContextSensitiveHelp([MarshalAs(UnmanagedType.Bool)] bool fEnterMode);
}

[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
[Guid("00000113-0000-0000-C000-000000000046")]
internal interface IOleInPlaceObject
{
	[PreserveSig]
	int GetWindow(ref IntPtr phwnd);

	[PreserveSig]
	int ContextSensitiveHelp([MarshalAs(UnmanagedType.Bool)] bool fEnterMode);

	[PreserveSig]
	int InPlaceDeactivate();

	[PreserveSig]
	int UIDeactivate();

	/// <summary>
	/// The container passes the object's new position and clipping rectangles, both in client
	/// coordinates of the parent window.
	/// </summary>
	[PreserveSig]
	int SetObjectRects(ref NativeMethods.NativeRect lprcPosRect, ref NativeMethods.NativeRect lprcClipRect);

	[PreserveSig]
	int ReactivateAndUndo();
}

[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
[Guid("0000011B-0000-0000-C000-000000000046")]
internal interface IOleContainer
{
	/// <summary>
	/// The moniker and enumerator come back as raw IntPtr values, not wrapped objects, so a
	/// non-zero result carries a reference that the receiver must release.
	/// </summary>
	[PreserveSig]
	int ParseDisplayName(IntPtr pbc, [MarshalAs(UnmanagedType.LPWStr)] string pszDisplayName, out int pchEaten, out IntPtr ppmkOut);

	[PreserveSig]
	int EnumObjects(uint grfFlags, out IntPtr ppenum);

	[PreserveSig]
	int LockContainer([MarshalAs(UnmanagedType.Bool)] bool fLock);
}

[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
[Guid("00000112-0000-0000-C000-000000000046")]
internal interface IOleObject
{
	/// <summary>
	/// Gives the object its site. Passing null detaches the object from it.
	/// </summary>
	[PreserveSig]
	int SetClientSite([MarshalAs(UnmanagedType.Interface)] IOleClientSite pClientSite);

	[PreserveSig]
	int GetClientSite([MarshalAs(UnmanagedType.Interface)] out IOleClientSite ppClientSite);

	[PreserveSig]
	int SetHostNames([MarshalAs(UnmanagedType.LPWStr)] string szContainerApp, [MarshalAs(UnmanagedType.LPWStr)] string szContainerObj);

	/// <summary>
	/// dwSaveOption takes the OLECLOSE values: 0 saves if dirty, 1 discards changes and 2 prompts.
	/// </summary>
	[PreserveSig]
	int Close(uint dwSaveOption);

	[PreserveSig]
	int SetMoniker(uint dwWhichMoniker, IMoniker pmk);

	[PreserveSig]
	int GetMoniker(uint dwAssign, uint dwWhichMoniker, out IMoniker ppmk);

	[PreserveSig]
	int InitFromData(IDataObject pDataObject, [MarshalAs(UnmanagedType.Bool)] bool fCreation, uint dwReserved);

	[PreserveSig]
	int GetClipboardData(uint dwReserved, out IDataObject ppDataObject);

	/// <summary>
	/// iVerb selects the action, for example -5 for in-place activation or -1 to show. lpmsg is by
	/// ref, so a message value must be passed even when no message triggered the verb. lprcPosRect
	/// is in hwndParent's client coordinates.
	/// </summary>
	[PreserveSig]
	int DoVerb(int iVerb, ref NativeMethods.NativeMsg lpmsg, [MarshalAs(UnmanagedType.Interface)] IOleClientSite pActiveSite, int lindex, IntPtr hwndParent, ref NativeMethods.NativeRect lprcPosRect);
}

[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
[Guid("B196B288-BAB4-101A-B69C-00AA00341D07")]
internal interface IOleControl
{
	[PreserveSig]
	int GetControlInfo(IntPtr pCI);

	[PreserveSig]
	int OnMnemonic(ref NativeMethods.NativeMsg pMsg);

	[PreserveSig]
	int OnAmbientPropertyChange(int dispID);

	/// <summary>
	/// true stops the control from firing events and false resumes them. Each true needs a matching
	/// false, because the control keeps a freeze count.
	/// </summary>
	[PreserveSig]
	int FreezeEvents([MarshalAs(UnmanagedType.Bool)] bool bFreeze);
}

[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
[Guid("0000010D-0000-0000-C000-000000000046")]
internal interface IViewObject
{
	/// <summary>
	/// dwDrawAspect 1 draws the content view and lindex -1 draws the whole object. The image goes
	/// to hdcDraw inside lprcBounds, and lprcWBounds and pfnContinue may be IntPtr.Zero when no
	/// metafile bounds or abort callback is wanted.
	/// </summary>
	[PreserveSig]
	int Draw(uint dwDrawAspect, int lindex, IntPtr pvAspect, IntPtr ptd, IntPtr hdcTargetDev, IntPtr hdcDraw, ref NativeMethods.NativeRect lprcBounds, IntPtr lprcWBounds, IntPtr pfnContinue, uint dwContinue);

	[PreserveSig]
	int GetColorSet(uint dwDrawAspect, int lindex, IntPtr pvAspect, IntPtr ptd, IntPtr hicTargetDev, out IntPtr ppColorSet);

	[PreserveSig]
	int Freeze(uint dwDrawAspect, int lindex, IntPtr pvAspect, out int pdwFreeze);

	[PreserveSig]
	int Unfreeze(int dwFreeze);
}

[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
[Guid("7FD52380-4E07-101B-AE2D-08002B2EC713")]
internal interface IPersistStreamInit
{
	/// <summary>
	/// These members have no PreserveSig, so a failing HRESULT is thrown as an exception and
	/// success codes are dropped.
	/// </summary>
	void GetClassID(out Guid pClassID);

	/// <summary>
	/// This one keeps PreserveSig because S_OK (0) means changed since the last save and S_FALSE
	/// (1) means unchanged. Both are success codes that a void signature would lose.
	/// </summary>
	[PreserveSig]
	int IsDirty();

	/// <summary>
	/// The object must be initialized once, through either Load or InitNew, before other use.
	/// Calling one after the other fails.
	/// </summary>
	void Load(IStream pStm);

	void Save(IStream pStm, [MarshalAs(UnmanagedType.Bool)] bool fClearDirty);

	void GetSizeMax(out long pcbSize);

	void InitNew();
}

/// <summary>
/// The COM service provider (not System.IServiceProvider): the browser asks its site for the
/// authentication, security and binding-window services through it.
/// </summary>
[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
[Guid("6D5140C1-7436-11CE-8034-00AA006009FA")]
internal interface IServiceProvider
{
	/// <summary>
	/// An implementer writes an AddRef'd interface pointer into ppvObject and returns S_OK. For a
	/// service it does not supply, it sets ppvObject to IntPtr.Zero and returns E_NOINTERFACE
	/// (0x80004002).
	/// </summary>
	[PreserveSig]
	int QueryService(ref Guid guidService, ref Guid riid, out IntPtr ppvObject);
}

[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
[Guid("79EAC9D0-BAF9-11CE-8C82-00AA004BA90B")]
internal interface IAuthenticate
{
	/// <summary>
	/// The username and password come back as pointers to Unicode strings that the callee allocates
	/// with the COM task allocator, and the caller frees them.
	/// </summary>
	[PreserveSig]
	int Authenticate(ref IntPtr phwnd, ref IntPtr pszUsername, ref IntPtr pszPassword);
}

[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
[Guid("79EAC9D5-BAFA-11CE-8C82-00AA004BA90B")]
internal interface IWindowForBindingUI
{
	[PreserveSig]
	int GetWindow(ref Guid rguidReason, ref IntPtr phwnd);
}

[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
[Guid("C4D244B0-D43E-11CF-893B-00AA00BDCE1A")]
internal interface IDocHostShowUI
{
	/// <summary>
	/// Returning S_OK means the host has handled the message and the browser shows none. S_FALSE
	/// lets the browser show its own box.
	/// </summary>
	[PreserveSig]
	int ShowMessage(IntPtr hwnd, [MarshalAs(UnmanagedType.LPWStr)] string lpstrText, [MarshalAs(UnmanagedType.LPWStr)] string lpstrCaption, int dwType, [MarshalAs(UnmanagedType.LPWStr)] string lpstrHelpFile, int dwHelpContext, ref int lpResult);

	[PreserveSig]
	int ShowHelp(IntPtr hwnd, [MarshalAs(UnmanagedType.LPWStr)] string pszHelpFile, int uCommand, int dwData, NativeMethods.NativeContextPoint ptMouse, [MarshalAs(UnmanagedType.IDispatch)] object pDispatchObjectHit);
}

[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
[Guid("BD3F23C0-D43E-11CF-893B-00AA00BDCE1A")]
internal interface IDocHostUIHandler
{
	/// <summary>
	/// S_OK tells the browser the host handled the menu, which suppresses the default one. S_FALSE
	/// lets the default menu appear.
	/// </summary>
	[PreserveSig]
	int ShowContextMenu(int dwID, ref NativeMethods.NativeContextPoint pt, [MarshalAs(UnmanagedType.IUnknown)] object pcmdtReserved, [MarshalAs(UnmanagedType.IDispatch)] object pdispReserved);

	/// <summary>
	/// The host fills the structure that the caller passes by ref, mainly its flag bits that change
	/// browser behavior such as borders and scroll bars.
	/// </summary>
	[PreserveSig]
	int GetHostInfo(ref NativeMethods.HostUiInfo info);

	[PreserveSig]
	int ShowUI(int dwID, IOleInPlaceActiveObject activeObject, IOleCommandTarget commandTarget, IOleInPlaceFrame frame, IOleInPlaceUIWindow doc);

	[PreserveSig]
	int HideUI();

	[PreserveSig]
	int UpdateUI();

	[PreserveSig]
	int EnableModeless([MarshalAs(UnmanagedType.Bool)] bool fEnable);

	[PreserveSig]
	int OnDocWindowActivate([MarshalAs(UnmanagedType.Bool)] bool fActivate);

	[PreserveSig]
	int OnFrameWindowActivate([MarshalAs(UnmanagedType.Bool)] bool fActivate);

	[PreserveSig]
	int ResizeBorder(ref NativeMethods.NativeRect rect, IOleInPlaceUIWindow doc, [MarshalAs(UnmanagedType.Bool)] bool fFrameWindow);

	[PreserveSig]
	int TranslateAccelerator(ref NativeMethods.NativeMsg msg, ref Guid group, uint nCmdID);

	[PreserveSig]
	int GetOptionKeyPath([MarshalAs(UnmanagedType.LPWStr)] out string key, uint dwReserved);

	[PreserveSig]
	int GetDropTarget(System.Windows.Forms.IDropTarget pDropTarget, out System.Windows.Forms.IDropTarget ppDropTarget);

	[PreserveSig]
	int GetExternal([MarshalAs(UnmanagedType.IDispatch)] out object ppDispatch);

	/// <summary>
	/// S_FALSE with a null out string leaves the URL unchanged, and S_OK with a new string replaces
	/// it.
	/// </summary>
	[PreserveSig]
	int TranslateUrl(uint dwTranslate, [MarshalAs(UnmanagedType.LPWStr)] string strUrlIn, [MarshalAs(UnmanagedType.LPWStr)] out string pstrUrlOut);

	[PreserveSig]
	int FilterDataObject(IDataObject pDO, out IDataObject ppDORet);
}
