/*
 * Holds a document for handing out NodeCursor objects, plus static helpers over one shared
 * internet session handle: opening and closing it, blanking a cookie and setting a per-connection
 * proxy. OpenSession must succeed before SetConnectionProxy, which passes that handle to the
 * option call.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Text;

internal sealed class InternetSession
{
    private const uint PerConnectionProxyServer = 2;
    private const uint OptionPerConnectionOption = 75;
    private const uint OptionRefresh = 37;

    private DocumentNode document;
    /// <summary>
    /// Static, so every instance and static method shares one session; zero means none is open.
    /// </summary>
    private static IntPtr sessionHandle;

    public InternetSession(DocumentNode document)
    {
        this.document = document;
    }

    public NodeCursor CreateContext ()
    {
        return new NodeCursor(this.document) ;
    }

    #region COM_FOR_COOKIE
    public static void OpenSession()
    {
        TraceLogger.LogInfo(StringTable.ResolveString(-1508986646), new object[0]);
        sessionHandle = NativeMethods.InternetOpen(string.Empty, 1, null, null, 0);
        // A zero handle means the open failed; the exception carries the last Win32 error code.
        if (sessionHandle == IntPtr.Zero)
        {
            throw new Win32Exception(
                Marshal.GetLastWin32Error(),
                StringTable.ResolveString(-1508986698));
        }
    }

    public static void CloseSession()
    {
        TraceLogger.LogInfo(StringTable.ResolveString(-1508986795), new object[0]);
        if (sessionHandle != IntPtr.Zero)
        {
            bool closed = NativeMethods.InternetCloseHandle(sessionHandle);
            // Zeroed after closing, so a second CloseSession does nothing.
            sessionHandle = IntPtr.Zero;
        }
    }

    public static void ExpireCookie(string url, string cookieName)
    {
        if( string.IsNullOrEmpty(url) )
        {
            return;
        }

        #region Only clear
        int size = 0;
        // The first call only asks for the size. Only when a read into a buffer of that size also
        // succeeds is the named cookie set to an empty string.
        if ( NativeMethods.InternetGetCookie(url, null, null, ref size) )
        {
            StringBuilder cookie = new StringBuilder((int)size);
            if (NativeMethods.InternetGetCookie(url, null, cookie, ref size))
            {
                if (!NativeMethods.InternetSetCookie(url, cookieName, string.Empty))
                {
                    Marshal.GetLastWin32Error();
                }
            }
        }
        #endregion
    }

    public static void SetConnectionProxy ( string host , int port )
    {
        int count = 1 ;
        NativeMethods.ConnectionOptionList list = new NativeMethods.ConnectionOptionList() ;

        NativeMethods.ConnectionOption[] options = new NativeMethods.ConnectionOption[count] ;
        int size1 = Marshal.SizeOf(list) ;
        int size2 = Marshal.SizeOf(options[0]) ;

        list.Size = (uint)size1 ;
        list.OptionCount = (uint)count ;

        // The single option holds the proxy text built from host and port, in unmanaged ANSI
        // memory freed at the end.
        options[0].Option = PerConnectionProxyServer ;
        options[0].Value = Marshal.StringToHGlobalAnsi(string.Format(StringTable.ResolveString(-1508986761),host,port)) ;

        // The zeroed array clears the unmanaged block before each option struct is written at its
        // offset.
        byte[] buffer = new byte[ size2 * count ] ;
        IntPtr opts = Marshal.AllocCoTaskMem(count * size2) ;
        Marshal.Copy(buffer,0,opts,count*size2) ;
        for (int i = 0; i < count; i++)
        {
            Marshal.StructureToPtr(options[i], new IntPtr(opts.ToInt64() + i * size2), false) ;
        }

        // The list points at the unmanaged option array and is then itself copied to unmanaged
        // memory for the call.
        list.Options = opts ;

        IntPtr bufferIntPtr = Marshal.AllocCoTaskMem(size1) ;
        Marshal.StructureToPtr(list,bufferIntPtr,false) ;

        if( !NativeMethods.InternetSetOption(sessionHandle,OptionPerConnectionOption,bufferIntPtr,size1))
        {
            throw new Win32Exception(
                Marshal.GetLastWin32Error(),
                StringTable.ResolveString(-1508986779));
        }
        // enforce a global refresh of the Internet options
        NativeMethods.InternetSetOption(IntPtr.Zero,OptionRefresh,IntPtr.Zero,0) ;

        Marshal.FreeCoTaskMem(bufferIntPtr) ;
        Marshal.FreeHGlobal(options[0].Value) ;
    }
    #endregion
}
