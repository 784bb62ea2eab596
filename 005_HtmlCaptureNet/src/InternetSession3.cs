/*
 * Wraps WinINet calls around one process-wide session handle held in a static field. Open creates
 * that handle and Close releases and zeroes it. The two Apply methods need the handle, since they
 * set their per-connection option list on it. Each Apply method packs its options by hand into
 * unmanaged memory, passes the list to InternetSetOption, makes two more global option calls and
 * then frees what it allocated. SyncCookies works on the WinINet cookie store for a URL without
 * using the handle.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;

internal static class InternetSession3
{
    private static IntPtr internetHandle = IntPtr.Zero;

    public static void Open()
    {
        TraceLogger.LogInfo(StringTable.ResolveString(-1508986646));
        // On success the handle stays in internetHandle for later calls. A zero result means
        // failure and is turned into a Win32Exception that carries the last native error.
        internetHandle = NativeMethods.InternetOpen(string.Empty, 1, null, null, 0);
        if (internetHandle == IntPtr.Zero)
        {
            throw new System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error(), StringTable.ResolveString(-1508986698));
        }
    }

    public static void Close()
    {
        TraceLogger.LogInfo(StringTable.ResolveString(-1508986795));
        if (internetHandle != IntPtr.Zero)
        {
            bool flag = NativeMethods.InternetCloseHandle(internetHandle);
            // Zeroing the field makes a second Close skip the native call.
            internetHandle = IntPtr.Zero;
        }
    }

    public static void ApplyProxy(string host, int port)
    {
        // Two options are sent: option 1 with integer value 2, and option 2 holding a pointer to
        // an ANSI string formatted from host and port.
        int num = 2;
        NativeMethods.ConnectionOptionList structure = new NativeMethods.ConnectionOptionList();
        NativeMethods.ConnectionOption[] structureArray = new NativeMethods.ConnectionOption[num];
        int num4 = Marshal.SizeOf(structure);
        int elmSize = Marshal.SizeOf(structureArray[0]);
        structure.Size = num4;
        structure.Connection = IntPtr.Zero;
        structure.OptionCount = num;
        structureArray[0].Option = 1;
        structureArray[0].Value = 2;
        structureArray[1].Option = 2;
        structureArray[1].StringValue = Marshal.StringToHGlobalAnsi(string.Format(StringTable.ResolveString(-1508986761), host, port));
        // Each option is packed as a 4-byte id followed by its value at a pointer-sized offset,
        // so one buffer slot is elmSize bytes.
        byte[] buffer = new byte[elmSize * num];
        int index = 0;
        while (index < num)
        {
            // The id goes at the start of its slot. With elmSize 16 in a 64-bit process, the
            // second option's id lands at byte 16 and its pointer at byte 24.
            BitConverter.GetBytes(structureArray[index].Option).CopyTo(buffer, index * elmSize);
            switch (structureArray[index].Option)
            {
                case 1:
                    BitConverter.GetBytes(structureArray[index].Value).CopyTo(buffer, (index * elmSize) + IntPtr.Size);
                    break;

                case 2:
                case 3:
                    // The string pointer is written at the width of a pointer in this process.
                    (IntPtr.Size == 8 ? BitConverter.GetBytes((structureArray[index].StringValue).ToInt64()) : BitConverter.GetBytes((structureArray[index].StringValue).ToInt32())).CopyTo(buffer, (index * elmSize) + IntPtr.Size);
                    break;
            }
            index++;
        }
        // The packed bytes are copied to native memory, whose address becomes the list's Options
        // field. The list itself is then marshalled into its own block for the call.
        IntPtr ptr = Marshal.AllocCoTaskMem(num * elmSize);
        Marshal.Copy(buffer, 0, ptr, num * elmSize);
        structure.Options = ptr;
        IntPtr destination = Marshal.AllocCoTaskMem(num4);
        Marshal.StructureToPtr(structure, destination, false);
        // InternetSetOption reads both blocks and the string during the call, so they are freed
        // only after it and the two follow-up calls return.
        if (!NativeMethods.InternetSetOption(internetHandle, 75, destination, num4))
        {
            throw new System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error(), StringTable.ResolveString(-1508986779));
        }
        NativeMethods.InternetSetOption(IntPtr.Zero, 39, IntPtr.Zero, 0);
        NativeMethods.InternetSetOption(IntPtr.Zero, 37, IntPtr.Zero, 0);
        Marshal.FreeCoTaskMem(structure.Options);
        Marshal.FreeCoTaskMem(destination);
        Marshal.FreeHGlobal(structureArray[1].StringValue);
    }

    public static void ApplyDirectConnection()
    {
        // Uses the same packing as ApplyProxy but with only option 1 and value 1, so there is no
        // string pointer to free afterwards.
        int num = 1;
        NativeMethods.ConnectionOptionList structure = new NativeMethods.ConnectionOptionList();
        NativeMethods.ConnectionOption[] structureArray = new NativeMethods.ConnectionOption[num];
        int num4 = Marshal.SizeOf(structure);
        int elmSize = Marshal.SizeOf(structureArray[0]);
        structure.Size = num4;
        structure.Connection = IntPtr.Zero;
        structure.OptionCount = num;
        structureArray[0].Option = 1;
        structureArray[0].Value = 1;
        byte[] buffer = new byte[elmSize * num];
        int index = 0;
        while (index < num)
        {
            BitConverter.GetBytes(structureArray[index].Option).CopyTo(buffer, index * elmSize);
            switch (structureArray[index].Option)
            {
                case 1:
                    BitConverter.GetBytes(structureArray[index].Value).CopyTo(buffer, (index * elmSize) + IntPtr.Size);
                    break;

                case 2:
                case 3:
                    (IntPtr.Size == 8 ? BitConverter.GetBytes((structureArray[index].StringValue).ToInt64()) : BitConverter.GetBytes((structureArray[index].StringValue).ToInt32())).CopyTo(buffer, (index * elmSize) + IntPtr.Size);
                    break;
            }
            index++;
        }
        IntPtr ptr = Marshal.AllocCoTaskMem(num * elmSize);
        Marshal.Copy(buffer, 0, ptr, num * elmSize);
        structure.Options = ptr;
        IntPtr destination = Marshal.AllocCoTaskMem(num4);
        Marshal.StructureToPtr(structure, destination, false);
        if (!NativeMethods.InternetSetOption(internetHandle, 75, destination, num4))
        {
            throw new System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error(), StringTable.ResolveString(-1508986779));
        }
        NativeMethods.InternetSetOption(IntPtr.Zero, 39, IntPtr.Zero, 0);
        NativeMethods.InternetSetOption(IntPtr.Zero, 37, IntPtr.Zero, 0);
        Marshal.FreeCoTaskMem(structure.Options);
        Marshal.FreeCoTaskMem(destination);
    }

    public static void SyncCookies(string url, string cookie)
    {
        if (string.IsNullOrEmpty(url))
        {
            return;
        }
        // The first call passes no buffer so that num receives the needed size, and the second
        // call fills a StringBuilder of that size. If the first call fails, the existing cookies
        // are left alone.
        int num = 0;
        if (NativeMethods.InternetGetCookie(url, null, null, ref num))
        {
            StringBuilder cookieData = new StringBuilder(num);
            string lpszCookieName = null;
            if (NativeMethods.InternetGetCookie(url, lpszCookieName, cookieData, ref num))
            {
                // Each stored name=value pair is cleared by setting its trimmed name to an empty
                // value. A failure is logged with the name and URL, and the loop goes on.
                foreach (string str3 in cookieData.ToString().Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    string[] strArray = str3.Split(new char[] { '=' }, 2);
                    if (strArray.Length == 2)
                    {
                        string name = strArray[0].Trim();
                        if (!NativeMethods.InternetSetCookie(url, name, string.Empty))
                        {
                            int lastWin32Error = Marshal.GetLastWin32Error();
                            TraceLogger.LogError(StringTable.ResolveString(-1508986873), name, url);
                        }
                    }
                }
            }
        }
        // Returning here still leaves the earlier cookies cleared, so an empty cookie string
        // removes the URL's cookies without adding any.
        if (string.IsNullOrEmpty(cookie))
        {
            return;
        }
        foreach (string str5 in cookie.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
        {
            // Splitting with a limit of 2 keeps any further '=' in the value: "a=b=c" gives name
            // "a" and value "b=c". A part with no '=' is logged as a warning and skipped.
            string[] strArray2 = str5.Split(new char[] { '=' }, 2);
            if (strArray2.Length != 2)
            {
                TraceLogger.LogWarning(StringTable.ResolveString(-1508986838));
            }
            else
            {
                string str6 = strArray2[0];
                string cookieValue = strArray2[1];
                if (!NativeMethods.InternetSetCookie(url, str6, cookieValue))
                {
                    // The value is written to the log as a fixed mask, not its real text.
                    TraceLogger.LogError(StringTable.ResolveString(-1508986473), str6, "***", url);
                }
            }
        }
    }
}
