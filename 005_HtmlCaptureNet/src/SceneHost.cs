using System;
using System.Threading;
using System.Windows.Forms;

internal sealed class SceneHost {
	private Thread th;
	private bool ok;
	private Control sup;

	/// <summary>
	/// Starts a background thread that services the "System.Windows.Forms.Control.Invoke" requirements of the WebKit.NET framework.
	/// </summary>
	public void Start() {
		// A second call after the thread is ready returns at once, so only one support thread and
		// control exist.
		if(ok) return;

		th = new Thread(WorkingThread);
		th.Name = "WebKit support thread";
		th.IsBackground = true;

		th.SetApartmentState(ApartmentState.STA); // we need single threaded apartments for Windows messages to work
		// The flag is cleared before the thread starts so the wait below only ends when the worker
		// has created its control and set it to true.
		ok = false;
		th.Start();
		while(!ok) Thread.Sleep(0); // wait for thread to be ready

	}

	/// <summary>
	/// Attempt to stop the background support thread.
	/// </summary>
	public void Stop() {
		if(!ok) return; // nothing to stop
		// Clearing the flag ends the worker's message loop on its next pass; the thread is not
		// joined here.
		ok = false;
		th = null;
	}

	/// <summary>
	/// Assumes Start has run; th is null after Stop or a previous Abort.
	/// </summary>
	public void Abort() {
		th.Abort();
		th = null;
	}

	public bool WaitForThread(int msec) {
		return th.Join(msec);
	}

	public T CreateOnUiThread<T>() {
		ResultBox<T> p = new ResultBox<T>();
		// Before Start has finished, or after Stop, no object is built and the default of T is
		// returned.
		if(!ok) return default(T);
		p.Value = default(T);
		// Invoke runs the constructor on the support thread, which owns the control's handle, and
		// blocks until it finishes, so Value is filled when read.
		sup.Invoke((MethodInvoker)p.CreateInstance);
		return p.Value;
	}

	/// <summary>
	/// This routine is in a seperate thread and services the GUI requirements of the WebKit framework.
	/// </summary>
	private void WorkingThread() {
		TraceLogger.LogInfo("Entered WebKit.NET support thread, TID={0}", new object[] { Thread.CurrentThread.ManagedThreadId });
		try {
			sup = new Control();
			sup.CreateControl();
			ok = true;
			NativeMethods.NativeMsg msg = default(NativeMethods.NativeMsg);
			// PeekMessage with remove flag 1 takes at most one message per pass, and the one
			// millisecond sleep keeps the loop from spinning a core while idle.
			while(ok) {
				if(NativeMethods.PeekMessage(ref msg, IntPtr.Zero, 0, 0, 1)) {
					NativeMethods.TranslateMessage(ref msg);
					NativeMethods.DispatchMessage(ref msg);
				}
				Thread.Sleep(1);
			}
		} catch(ThreadAbortException) {
			TraceLogger.LogError("WebKit.NET support thread was aborted, TID={0}", new object[] { Thread.CurrentThread.ManagedThreadId });
		} catch(ThreadInterruptedException) {
			TraceLogger.LogError("WebKit.NET support thread was interrupted, TID={0}", new object[] { Thread.CurrentThread.ManagedThreadId });
		} catch(Exception ex) {
			TraceLogger.LogError("WebKit.NET support thread InvalidOperationException, TID={0}\n{1}", new object[] { Thread.CurrentThread.ManagedThreadId, ex.ToString() });
		}
		TraceLogger.LogInfo("Leaving WebKit.NET support thread, TID={0}", new object[] { Thread.CurrentThread.ManagedThreadId });
	}

	private sealed class ResultBox<TValue> {
		public TValue Value;

		public void CreateInstance() {
			Value = Activator.CreateInstance<TValue>();
		}
	}
}
