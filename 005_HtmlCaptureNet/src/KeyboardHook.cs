/*
 * Installs a Windows CBT hook (type 5) for the current thread only. It refuses creation of any
 * window whose class matches one fixed name and passes every other event to the next hook. Install
 * and Uninstall do nothing when already in that state.
 */
using System;
using System.Text;

internal sealed class KeyboardHook
{
  private IntPtr hook;
  private NativeMethods.HookProc callback;
  public KeyboardHook()
  {

  }

  public void Install()
  {
    if (hook != IntPtr.Zero) return;
    // The delegate stays in a field so the garbage collector cannot free it while native code
    // still calls it.
    callback = new NativeMethods.HookProc(CallbackFunction);
    hook = NativeMethods.SetWindowsHookEx(5, callback, IntPtr.Zero, NativeMethods.GetCurrentThreadId());
  }

  public void Uninstall()
  {
    if (hook == IntPtr.Zero) return;
    NativeMethods.UnhookWindowsHookEx(hook);
    hook = IntPtr.Zero;
  }

  public bool IsInstalled()
  {
    return (hook != IntPtr.Zero);
  }

  private int CallbackFunction(int nCode, IntPtr wp, IntPtr lp)
  {
    switch (nCode)
    {
      // Code 3 is window creation, where wp is the new window's handle; returning 1 cancels the
      // creation.
      case 3:
        StringBuilder s = new StringBuilder(256);
        NativeMethods.GetClassName(wp, s, 256);
        if (s.ToString() == StringTable.ResolveString(-1508997427)) return 1;
        break;
    }
    return NativeMethods.CallNextHookEx(hook, nCode, wp, lp);
  }
}
