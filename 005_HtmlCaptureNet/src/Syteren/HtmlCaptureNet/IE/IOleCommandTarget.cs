/*
 * Declares the command-target interface as two vtable methods whose order must stay as written.
 * Both return the raw HRESULT as an int, and each takes its GUID, array and VARIANT arguments as
 * nint pointers that the caller must allocate and free.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Syteren.HtmlCaptureNet.IE;

[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
[Guid("B722BCCB-4E68-101B-A2BC-00AA00404770")]
internal interface IOleCommandTarget
{
	[MethodImpl(MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.I4)]
	int QueryStatus([In] nint pguidCmdGroup, [In][MarshalAs(UnmanagedType.U4)] uint cCmds, [In][Out] nint prgCmds, [In][Out] nint pCmdText);

	[MethodImpl(MethodImplOptions.PreserveSig)]
	[return: MarshalAs(UnmanagedType.I4)]
	int Exec([In] nint pguidCmdGroup, [In][MarshalAs(UnmanagedType.U4)] uint nCmdID, [In][MarshalAs(UnmanagedType.U4)] uint nCmdexecopt, [In] nint pvaIn, [In][Out] nint pvaOut);
}
