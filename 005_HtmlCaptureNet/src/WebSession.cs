using System;
using System.Runtime.InteropServices;
using System.Text;

/// <summary>
/// Cookies and api setup.
/// </summary>
internal sealed class WebSession
{
	private XmlNodeBase root;
	/// <summary>
	/// Internet Handle
	/// </summary>
	private static IntPtr internetHandle;

	/// <summary>
	/// Creates cookie access interface.
	/// </summary>
	/// <param name="root">Document node.</param>
	public WebSession(XmlNodeBase root)
	{
		this.root = root;
	}
	public ShapeCursor CreateSession()
	{
		return new ShapeCursor(root);
	}
	/// <summary>
	/// Opens the agent.
	/// </summary>
	public static void Open()
	{
		TraceLogger.LogInfo(StringTable.ResolveString(-1508986646), new object[0]);

		internetHandle = NativeMethods.InternetOpen(String.Empty, 1, null, null, 0);
		if (internetHandle == IntPtr.Zero)
		{
			throw new System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error(), StringTable.ResolveString(-1508986698));
		}
	}
	/// <summary>
	/// Closes the agent.
	/// </summary>
	public static void Close()
	{
		TraceLogger.LogInfo(StringTable.ResolveString(-1508986795), new object[0]);

		if (internetHandle != IntPtr.Zero)
		{
			NativeMethods.InternetCloseHandle(internetHandle);
			// Zeroing the handle makes a second Close a no-op.
			internetHandle = IntPtr.Zero;
		}
	}
	/// <summary>
	/// Removes the cookie.
	/// </summary>
	/// <param name="url">A fully qualified URL that points to the cookie to be removed.</param>
	/// <param name="cookieName">Name of the cookie.</param>
	public static void ExpireCookie(string url, string cookieName)
	{
		// Null or empty URL returns at once with no native call.
		if (string.IsNullOrEmpty(url))
		{
			return;
		}
		int origLen = 0;

		// Try get the length of cookie of this url.
		if (NativeMethods.InternetGetCookie(url, null, null, ref origLen))
		{
			StringBuilder sbCookieValue = new StringBuilder(origLen);

			// The second call fills a buffer sized by the first; the length is passed by ref and
			// updated.
			if (NativeMethods.InternetGetCookie(url, null, sbCookieValue, ref origLen))
			{
				// The named cookie is set again with an expiry date in the past.
				NativeMethods.InternetSetCookie(url, cookieName, ";expires=Sat, 01-Jan-2000 00:00:00 GMT");
			}
		}
	}
	/// <summary>
	/// Sets the proxy.
	/// </summary>
	/// <param name="server">Address of the proxy server.</param>
	/// <param name="port">Port of the proxy service.</param>
	/// <exception cref="System.ComponentModel.Win32Exception"><c>Win32Exception</c>.</exception>
	public static void SetOption(string server, int port)
	{
		// Two per-connection options are sent: a flags value and a formatted server and port
		// string.
		int iLen = 2 /* setting length */;
		NativeMethods.ConnectionOptionList struct_INTERNET_PER_CONN_OPTION_LISTSet = default(NativeMethods.ConnectionOptionList);
		NativeMethods.ConnectionOption[] list = new NativeMethods.ConnectionOption[iLen];
		int totalLen = Marshal.SizeOf(struct_INTERNET_PER_CONN_OPTION_LISTSet);
		int itemLen = Marshal.SizeOf(list[0]);
		struct_INTERNET_PER_CONN_OPTION_LISTSet.Size = totalLen;
		struct_INTERNET_PER_CONN_OPTION_LISTSet.OptionCount = iLen;
		list[0].IntValue = 2;
		// Allocated unmanaged and freed at the end of this method; InternetSetOption must finish
		// using it first.
		list[1].StringValue = Marshal.StringToHGlobalAnsi(string.Format(StringTable.ResolveString(-1508986761), server, port));
		byte[] optionsBytes = new byte[itemLen * iLen];
		IntPtr options = Marshal.AllocCoTaskMem(iLen * itemLen);
		// The options block is zeroed first, then the two list entries set above are copied into it.
		Marshal.Copy(optionsBytes, 0, options, iLen * itemLen);
		for (int i = 0; i < iLen; i++)
		{
			Marshal.StructureToPtr(list[i], new IntPtr(options.ToInt64() + i * itemLen), false);
		}
		struct_INTERNET_PER_CONN_OPTION_LISTSet.Options = options;
		IntPtr ptrSet = Marshal.AllocCoTaskMem(totalLen);
		Marshal.StructureToPtr(struct_INTERNET_PER_CONN_OPTION_LISTSet, ptrSet, false);
		// Uses the handle from Open; if Open has not run, the handle is zero.
		if (!NativeMethods.InternetSetOption(internetHandle, 75 /* INTERNET_OPTION_PER_CONNECTION_OPTION */, ptrSet, totalLen))
		{
			throw new System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error(), StringTable.ResolveString(-1508986779));
		}
		// Runs only after a successful set; a failure throws before the two buffers below are
		// freed.
		NativeMethods.InternetSetOption(IntPtr.Zero, 37 /* INTERNET_OPTION_SETTINGS_CHANGED */, IntPtr.Zero, 0);
		Marshal.FreeCoTaskMem(ptrSet);
		Marshal.FreeHGlobal(list[1].StringValue);
	}
}
