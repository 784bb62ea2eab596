/*
 * Wraps WinInet calls around one process-wide session handle held in a static field. OpenSession
 * must run before SetConnectionOption, which passes that handle to InternetSetOption. CloseSession
 * releases the handle and clears the field, so a second close does nothing. ExpireCookie
 * overwrites a cookie with an expiry one day in the past, and Wrap hands the stored configuration
 * to a new ItemCursor.
 */
using System;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Text;

internal sealed class WinInet
{
	const uint InternetOpenTypeDirect = 1;
	const uint PerConnProxyServer = 2;
	const uint InternetOptionPerConnectionOption = 75;
	const uint InternetOptionRefresh = 37;

	ConfigElement m_config;
	static IntPtr hSession;

	public WinInet(ConfigElement config)
	{
		m_config = config;
	}
	public ItemCursor Wrap()
	{
		return new ItemCursor(m_config);
	}
	public static void OpenSession()
	{
		TraceLogger.LogInfo(StringTable.ResolveString(-1508986646), new object[0]);
		hSession = NativeMethods.InternetOpen(string.Empty, InternetOpenTypeDirect, null, null, 0u);
		if (hSession == IntPtr.Zero)
			throw new Win32Exception(Marshal.GetLastWin32Error(), StringTable.ResolveString(-1508986698));
	}
	public static void CloseSession()
	{
		TraceLogger.LogInfo(StringTable.ResolveString(-1508986795), new object[0]);
		if (hSession != IntPtr.Zero)
		{
			NativeMethods.InternetCloseHandle(hSession);
			hSession = IntPtr.Zero;
		}
	}
	public static void ExpireCookie(string url, string cookieName)
	{
		if (string.IsNullOrEmpty(url))
			return;
		int dwCookieSize = 0;
		// The first call passes no buffer, so WinInet reports the size it needs in dwCookieSize.
		// If the call fails, the method returns without touching any cookie.
		if (!NativeMethods.InternetGetCookie(url, null, null, ref dwCookieSize))
			return;
		StringBuilder lpCookieData = new StringBuilder(dwCookieSize);
		// The named cookie is written back with an empty value and an expiry date in the past.
		if (NativeMethods.InternetGetCookie(url, null, lpCookieData, ref dwCookieSize) && !NativeMethods.InternetSetCookie(url, cookieName, "; expires=" + DateTime.UtcNow.AddDays(-1).ToString("R")))
		{
			Marshal.GetLastWin32Error();
		}
	}
	public static void SetConnectionOption(string optionValue, int option)
	{
		const int cons = 1;
		NativeMethods.ConnectionOptionList list = new NativeMethods.ConnectionOptionList();
		IntPtr ptrList = IntPtr.Zero;
		IntPtr ptrOptions = IntPtr.Zero;

		NativeMethods.ConnectionOption[] options = new NativeMethods.ConnectionOption[cons];
		int set_size = Marshal.SizeOf(list);
		int opt_size = Marshal.SizeOf(options[0]);
		list.dwSize = set_size;
		list.dwOptionCount = cons;
		options[0].dwOption = PerConnProxyServer;
		// The proxy string is copied into unmanaged ANSI memory so the native structure can point
		// to it. It is freed at the end, after the option has been applied.
		options[0].pszValue = Marshal.StringToHGlobalAnsi(String.Format(StringTable.ResolveString(-1508986761), optionValue, option));
		
		// create unmanaged block of memory. 
		byte[] byteList = new byte[opt_size * cons];
		// The options block is zero-filled from a fresh byte array before each entry is marshalled
		// into it at offset i * opt_size.
		ptrOptions = Marshal.AllocCoTaskMem(cons * opt_size);
		Marshal.Copy(byteList, 0, ptrOptions, cons * opt_size);
		for (int i = 0; i < cons; i++)
			Marshal.StructureToPtr(options[i], (IntPtr)((long)ptrOptions + i * opt_size), false);
		list.pOptions = ptrOptions;

		ptrList = Marshal.AllocCoTaskMem(set_size);
		Marshal.StructureToPtr(list, ptrList, false);
		if (!NativeMethods.InternetSetOption(hSession, InternetOptionPerConnectionOption, ptrList, set_size))
		{
			// Throw exception on error.
			throw new Win32Exception(Marshal.GetLastWin32Error(), StringTable.ResolveString(-1508986779));
		}
		// Refreshing with a null handle makes WinInet reload its settings so the new proxy takes
		// effect.
		NativeMethods.InternetSetOption(IntPtr.Zero, InternetOptionRefresh, IntPtr.Zero, 0);
		Marshal.FreeCoTaskMem(ptrList);
		Marshal.FreeHGlobal(options[0].pszValue);
	}
}
