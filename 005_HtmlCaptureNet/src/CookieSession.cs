/*
 * Static members drive native internet functions: OpenSession stores one process-wide handle,
 * SetProxyOption applies proxy settings on it, and CloseSession releases it, so OpenSession must
 * run first. SetCookie writes cookies for a URL, and the instance fields hold a tint colour that
 * TryLoadCookie parses.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.InteropServices;
using System.Text;

internal struct CookieSession
{
    #region Private declarations

    // Handle for internet connection.
    private static IntPtr internetHandle;

    #endregion

    #region Public properties

    public bool cookieSet;

    public CookieOptions cookieOptions;

    public Color tintColor;

    #endregion

    public static void OpenSession()
    {
        TraceLogger.LogInfo(StringTable.ResolveString(-1508986646), new object[0]);

        // A zero handle means opening failed; the last Win32 error then becomes a Win32Exception.
        internetHandle = NativeMethods.InternetOpen(string.Empty,
            1u,
            null,
            null,
            0u);
        if (internetHandle == IntPtr.Zero)
            throw new System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error(), StringTable.ResolveString(-1508986698));
    }

    public static void CloseSession()
    {
        TraceLogger.LogInfo(StringTable.ResolveString(-1508986795), new object[0]);
        // The guard skips closing when no session is open, and the handle is zeroed either way, so
        // repeated calls are harmless.
        if (internetHandle != IntPtr.Zero)
        {
            var status = NativeMethods.InternetCloseHandle(internetHandle);
        }
        internetHandle = IntPtr.Zero;
    }

    public static void SetCookie(string url, string cookies)
    {
        if (string.IsNullOrEmpty(url))
            return;

        // The first call passes no buffer and only fills size with the length needed; if it fails,
        // nothing is written.
        var size = 0;
        if (!NativeMethods.InternetGetCookie(url, null, null, ref size))
            return;

        var buffer = new StringBuilder(size);

        // The second call fills a buffer of that size, and the given cookies are then written to
        // the same URL.
        if (NativeMethods.InternetGetCookie(url, null, buffer, ref size))
        {
            if (!NativeMethods.InternetSetCookie(url, null, cookies))
                Marshal.GetLastWin32Error();
        }
    }

    /// <summary>
    /// Requires an open session, since it configures internetHandle; a refused option throws a
    /// Win32Exception.
    /// </summary>
    public static void SetProxyOption(string host, int port)
    {
        const int size = 2;
        var info = new NativeMethods.ConnectionOptionList();

        var elementData = new NativeMethods.ConnectionOption[size];
        var elementSize = Marshal.SizeOf(elementData[0]);
        int infoSize = Marshal.SizeOf(info);
        info.Size = infoSize;
        info.OptionCount = size;
        elementData[0].Option = 1u;
        elementData[0].Value = new IntPtr(2);
        elementData[1].Option = 2u;
        // The host and port are formatted into an ANSI string in unmanaged memory, which is freed
        // at the end.
        elementData[1].Value = Marshal.StringToHGlobalAnsi(string.Format(StringTable.ResolveString(-1508986761), host, port));

        var buffer = new byte[elementSize * size];
        var bufferDataPointer = Marshal.AllocCoTaskMem(size * elementSize);
        // Copying the zero-filled array first clears the block before the elements are written
        // into it.
        Marshal.Copy(buffer, 0, bufferDataPointer, size * elementSize);
        // Element i is written at offset i * elementSize; with a 16-byte element, element 1 starts
        // 16 bytes in.
        for (var i = 0; i < size; i++)
            Marshal.StructureToPtr(elementData[i], new IntPtr(bufferDataPointer.ToInt64() + i * elementSize), false);
        info.Options = bufferDataPointer;

        var infoPointer = Marshal.AllocCoTaskMem(infoSize);
        Marshal.StructureToPtr(info, infoPointer, false);

        if (!NativeMethods.InternetSetOption(internetHandle, 75u,
            infoPointer, infoSize))
        {
            throw new System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error(),
                StringTable.ResolveString(-1508986779));
        }
        NativeMethods.InternetSetOption(IntPtr.Zero, 37u, IntPtr.Zero, 0);

        Marshal.FreeCoTaskMem(infoPointer);
        Marshal.FreeHGlobal(elementData[1].Value);
    }

    public static bool TryLoadCookie(string val, ref CookieSession mBp)
    {
        if (val == null)
            return false;

        // Only a successful parse sets cookieSet; a failed parse leaves cookieSet as it was, and
        // null input returns false without touching mBp.
        var s = HtmlColors.TryParseColor(val, ref mBp.tintColor);
        if (s)
            mBp.cookieSet = true;
        return s;
    }
}
