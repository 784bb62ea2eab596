/*
 * Declares Win32 functions and sequential-layout structures so managed code can call native
 * message-pump, hook, GDI, COM stream and WinINet APIs directly. Each structure's fields are
 * marshalled in declaration order, so their order and types must match the native layout;
 * reordering a field shifts every offset native code reads or writes.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Text;

/// <summary>
/// Win32 declarations the library calls (user32, gdi32, ole32, urlmon, wininet), with the
/// structures those calls and the browser interfaces pass. Under Mono these libraries are absent
/// and a call fails with DllNotFoundException or EntryPointNotFoundException.
/// </summary>
internal static class NativeMethods
{
	/// <summary>
	/// Holds edges, not a size: width is Right minus Left, so (10, 20, 110, 70) is 100 by 50.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public struct NativeRect
	{
		public int Left;
		public int Top;
		public int Right;
		public int Bottom;

		public NativeRect(int left, int top, int right, int bottom)
		{
			Left = left;
			Top = top;
			Right = right;
			Bottom = bottom;
		}
	}

	/// <summary>
	/// Also nested in NativeMsg and MinMaxInfo, so its two-int layout fixes their field offsets.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public struct NativePoint
	{
		public int X;
		public int Y;
	}

	[StructLayout(LayoutKind.Sequential)]
	public struct NativeContextPoint
	{
		public int X;
		public int Y;
	}

	[StructLayout(LayoutKind.Sequential)]
	public struct NativeScrollInfo
	{
		public int CX;
		public int CY;
	}

	/// <summary>
	/// PeekMessage fills this through its ref parameter, and the same value can then be handed to
	/// TranslateMessage and DispatchMessage.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public struct NativeMsg
	{
		public IntPtr Hwnd;
		public int Message;
		public IntPtr WParam;
		public IntPtr LParam;
		public int Time;
		public NativePoint Point;
	}

	/// <summary>DOCHOSTUIINFO: cbSize must hold the structure's size.</summary>
	[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
	public struct HostUiInfo
	{
		public int cbSize;
		public int dwFlags;
		public int dwDoubleClick;
		public IntPtr pchHostCss;
		public IntPtr pchHostNS;
	}

	/// <summary>WINDOWPOS, read from and written back to WM_WINDOWPOSCHANGING's lParam.</summary>
	[StructLayout(LayoutKind.Sequential)]
	public struct WindowPosition
	{
		public IntPtr Hwnd;
		public IntPtr HwndInsertAfter;
		public int X;
		public int Y;
		public int CX;
		public int CY;
		public int Flags;
	}

	/// <summary>MINMAXINFO, read from and written back to WM_GETMINMAXINFO's lParam.</summary>
	[StructLayout(LayoutKind.Sequential)]
	public struct MinMaxInfo
	{
		public NativePoint Reserved;
		public NativePoint MaxSize;
		public NativePoint MaxPosition;
		public NativePoint MinTrackSize;
		public NativePoint MaxTrackSize;
	}

	/// <summary>One INTERNET_PER_CONN_OPTION: an option id and either a number or a string.</summary>
	[StructLayout(LayoutKind.Sequential)]
	public struct ConnectionOption
	{
		public int Option;
		public int Value;
		public IntPtr StringValue;
	}

	/// <summary>INTERNET_PER_CONN_OPTION_LIST.</summary>
	[StructLayout(LayoutKind.Sequential)]
	public struct ConnectionOptionList
	{
		public int Size;
		public IntPtr Connection;
		public int OptionCount;
		public int OptionError;
		/// <summary>
		/// Points to unmanaged memory holding OptionCount ConnectionOption entries, each
		/// Marshal.SizeOf(ConnectionOption) bytes apart.
		/// </summary>
		public IntPtr Options;
	}

	/// <summary>
	/// Marshalled to native code as a function pointer, so a managed reference to the delegate must
	/// outlive the hook or the collector may free it.
	/// </summary>
	public delegate int HookProc(int nCode, IntPtr wParam, IntPtr lParam);

	/// <summary>
	/// A remove value of 1 takes the message off the queue and 0 leaves it there; false means the
	/// queue is empty.
	/// </summary>
	[DllImport("user32.dll")]
	public static extern bool PeekMessage(ref NativeMsg msg, IntPtr hwnd, int filterMin, int filterMax, int remove);

	[DllImport("user32.dll")]
	public static extern bool TranslateMessage(ref NativeMsg msg);

	[DllImport("user32.dll")]
	public static extern IntPtr DispatchMessage(ref NativeMsg msg);

	/// <summary>
	/// SetLastError lets Marshal.GetLastWin32Error give the reason when this returns IntPtr.Zero;
	/// passing GetCurrentThreadId confines the hook to the calling thread.
	/// </summary>
	[DllImport("user32.dll", SetLastError = true)]
	public static extern IntPtr SetWindowsHookEx(int idHook, HookProc callback, IntPtr hInstance, int threadId);

	[DllImport("user32.dll")]
	public static extern bool UnhookWindowsHookEx(IntPtr hook);

	[DllImport("user32.dll")]
	public static extern int CallNextHookEx(IntPtr hook, int nCode, IntPtr wParam, IntPtr lParam);

	/// <summary>
	/// The StringBuilder needs a capacity of at least maxCount; the result is the number of
	/// characters copied, 0 on failure.
	/// </summary>
	[DllImport("user32.dll", CharSet = CharSet.Auto)]
	public static extern int GetClassName(IntPtr hwnd, StringBuilder className, int maxCount);

	[DllImport("user32.dll")]
	public static extern bool PrintWindow(IntPtr hwnd, IntPtr hdc, int flags);

	[DllImport("kernel32.dll")]
	public static extern int GetCurrentThreadId();

	/// <summary>
	/// The region handle must be freed with DeleteObject; SelectClipRgn selects a copy, so it can
	/// be freed right after.
	/// </summary>
	[DllImport("gdi32.dll")]
	public static extern IntPtr CreateRectRgn(int left, int top, int right, int bottom);

	[DllImport("gdi32.dll")]
	public static extern int SelectClipRgn(IntPtr hdc, IntPtr hrgn);

	[DllImport("gdi32.dll")]
	public static extern bool DeleteObject(IntPtr handle);

	/// <summary>
	/// Passing IntPtr.Zero as hGlobal makes the call allocate its own memory; the result is an
	/// HRESULT, 0 on success.
	/// </summary>
	[DllImport("ole32.dll")]
	public static extern int CreateStreamOnHGlobal(IntPtr hGlobal, bool deleteOnRelease, out IStream stream);

	[DllImport("urlmon.dll")]
	public static extern int CoInternetSetFeatureEnabled(uint feature, uint flags, bool enable);

	/// <summary>
	/// Returns IntPtr.Zero on failure; a returned handle is freed with InternetCloseHandle.
	/// </summary>
	[DllImport("wininet.dll", CharSet = CharSet.Auto, SetLastError = true)]
	public static extern IntPtr InternetOpen(string agent, int accessType, string proxyName, string proxyBypass, int flags);

	[DllImport("wininet.dll", SetLastError = true)]
	public static extern bool InternetCloseHandle(IntPtr handle);

	[DllImport("wininet.dll", CharSet = CharSet.Auto, SetLastError = true)]
	public static extern bool InternetSetOption(IntPtr handle, int option, IntPtr buffer, int bufferLength);

	/// <summary>
	/// size carries the buffer size in and the needed size out, so a call that fails for lack of
	/// room can be retried with a larger buffer.
	/// </summary>
	[DllImport("wininet.dll", CharSet = CharSet.Auto, SetLastError = true)]
	public static extern bool InternetGetCookie(string url, string cookieName, StringBuilder cookieData, ref int size);

	[DllImport("wininet.dll", CharSet = CharSet.Auto, SetLastError = true)]
	public static extern bool InternetSetCookie(string url, string cookieName, string cookieData);
}
