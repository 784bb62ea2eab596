/*
 * Declares the URL security manager as a vtable interface derived from IUnknown, so calls go
 * through slots in declaration order rather than by DispId. Each method has PreserveSig and
 * returns its HRESULT as an int instead of throwing, so callers must test that value themselves.
 * Pointer and buffer arguments are plain nint, which leaves allocation and copying to the caller.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Syteren.HtmlCaptureNet.IE;

/// <summary>
/// The order of these eight methods fixes their vtable slots after the three IUnknown slots;
/// moving, adding or removing one shifts every later call to the wrong function.
/// </summary>
[ComImport]
[Guid("79EAC9EE-BAF9-11CE-8C82-00AA004BA90B")]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
internal interface IInternetSecurityManager
{
	[MethodImpl(MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.I4)]
	int SetSecuritySite([In] nint pSite);

	[MethodImpl(MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.I4)]
	int GetSecuritySite(out nint pSite);

	[MethodImpl(MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.I4)]
	int MapUrlToZone([In][MarshalAs(UnmanagedType.LPWStr)] string pwszUrl, out uint pdwZone, [In] uint dwFlags);

	/// <summary>
	/// pbSecurityId is a buffer pointer the caller owns, and pcbSecurityId is its length, passed in
	/// and updated on return.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.I4)]
	int GetSecurityId([In][MarshalAs(UnmanagedType.LPWStr)] string pwszUrl, [Out] nint pbSecurityId, [In][Out] ref uint pcbSecurityId, [In] ref uint dwReserved);

	[MethodImpl(MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.I4)]
	int ProcessUrlAction([In][MarshalAs(UnmanagedType.LPWStr)] string pwszUrl, uint dwAction, nint pPolicy, uint cbPolicy, nint pContext, uint cbContext, uint dwFlags, uint dwReserved);

	[MethodImpl(MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.I4)]
	int QueryCustomPolicy([In][MarshalAs(UnmanagedType.LPWStr)] string pwszUrl, ref Guid guidKey, out nint ppPolicy, out uint pcbPolicy, nint pContext, uint cbContext, uint dwReserved);

	[MethodImpl(MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.I4)]
	int SetZoneMapping(uint dwZone, [In][MarshalAs(UnmanagedType.LPWStr)] string lpszPattern, uint dwFlags);

	[MethodImpl(MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.I4)]
	int GetZoneMappings([In] uint dwZone, out System.Runtime.InteropServices.ComTypes.IEnumString ppenumString, [In] uint dwFlags);
}
