/*
 * Declares three vtable-style COM interfaces: a new-window evaluator, an HTTP security callback
 * and the OLE client site. Each is called through its vtable, so member order fixes the slots, and
 * each method returns its HRESULT as an int through PreserveSig instead of throwing.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Syteren.HtmlCaptureNet.IE;

[ComImport]
[Guid("D2BC4C84-3F72-4a52-A604-7BCBF3982CBB")]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
internal interface INewWindowManager
{
	/// <summary>
	/// fReplace uses UnmanagedType.Bool, a 4-byte BOOL rather than the 2-byte VARIANT_BOOL of the
	/// dispatch interfaces; the strings go as null-terminated UTF-16 pointers.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.I4)]
	int EvaluateNewWindow([In][MarshalAs(UnmanagedType.LPWStr)] string pszUrl, [In][MarshalAs(UnmanagedType.LPWStr)] string pszName, [In][MarshalAs(UnmanagedType.LPWStr)] string pszUrlContext, [In][MarshalAs(UnmanagedType.LPWStr)] string pszFeatures, [In][MarshalAs(UnmanagedType.Bool)] bool fReplace, [In][MarshalAs(UnmanagedType.U4)] uint dwFlags, [In][MarshalAs(UnmanagedType.U4)] uint dwUserActionTime);
}

[ComImport]
[Guid("79EAC9D7-BAFA-11CE-8C82-00AA004BA90B")]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
internal interface IHttpSecurity
{
	[MethodImpl(MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.I4)]
	int GetWindow([In] ref Guid rguidReason, [In][Out] ref nint phwnd);

	[MethodImpl(MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.I4)]
	int OnSecurityProblem([In][MarshalAs(UnmanagedType.U4)] uint dwProblem);
}

/// <summary>
/// Six methods in fixed vtable order. GetMoniker and GetContainer return their objects through out
/// parameters, so callers should check the int result before using those values.
/// </summary>
[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
[Guid("00000118-0000-0000-C000-000000000046")]
internal interface IOleClientSite
{
	[MethodImpl(MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.I4)]
	int SaveObject();

	[MethodImpl(MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.I4)]
	int GetMoniker([In][MarshalAs(UnmanagedType.U4)] uint dwAssign, [In][MarshalAs(UnmanagedType.U4)] uint dwWhichMoniker, [MarshalAs(UnmanagedType.Interface)] out System.Runtime.InteropServices.ComTypes.IMoniker ppmk);

	[MethodImpl(MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.I4)]
	int GetContainer([MarshalAs(UnmanagedType.Interface)] out IOleContainer ppContainer);

	[MethodImpl(MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.I4)]
	int ShowObject();

	[MethodImpl(MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.I4)]
	int OnShowWindow([In][MarshalAs(UnmanagedType.Bool)] bool fShow);

	[MethodImpl(MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.I4)]
	int RequestNewObjectLayout();
}
