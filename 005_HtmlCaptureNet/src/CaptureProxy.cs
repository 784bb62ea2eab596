/*
 * Wraps a browser backend so that callers on any thread reach it through an ISynchronizeInvoke
 * object; each member except IsBusy and the handler Add/Remove methods is marshalled with a
 * blocking Invoke onto the synchronizing thread. Backend events reach the proxy's private On*
 * methods, which re-raise them to the proxy's own subscribers with the proxy as sender. That
 * forwarding is wired only by ApplySettings, so it must run before events can reach those
 * subscribers. Subscriber lists are updated without locks through compare-and-swap loops.
 * CaptureImage and Dispose first probe the synchronizing thread with a three-second wait so a
 * stalled thread cannot block them indefinitely.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using Syteren.HtmlCaptureNet;

// Client interface wrapper
internal sealed class CaptureProxy : IDisposable, IBrowser
{
    #region Private declarations

    // Browser backend
    private IBrowser mBackend;

    // Synchronize object
    private ISynchronizeInvoke mSyncObject;

    // Optional callback for dispose
    private SceneHost mCallback;

    #endregion

    #region Events

    // Chain complete event
    private CompleteEventHandler mCompleteHandler;

    // Chain navigate error event
    private NavigateErrorCallback mNavigateErrorHandler;

    // Chain frame event
    private FrameEventCallback mFrameEventHandler;

    // Chain redirect event
    private RedirectCallback mRedirectHandler;

    // Chain download event
    private DownloadCallback mDownloadHandler;

    #endregion

    #region Constructor

    // Constructor
    public CaptureProxy(IBrowser backend, ISynchronizeInvoke synchronize, SceneHost callback = null)
    {
        // No backend handlers are hooked here, so nothing is forwarded until ApplySettings runs;
        // callback may be null, and then Dispose only works on the backend.
        mBackend = backend;
        mSyncObject = synchronize;
        mCallback = callback;
    }

    #endregion

    #region Client interface

    public void ApplySettings(CaptureSettings args)
    {
        // Forwarding handlers are hooked before the settings are applied, so events raised while
        // applying are already forwarded. Handlers from an earlier call are removed first, so
        // events are forwarded once.
        mBackend.RemoveCompleteHandler(new CompleteEventHandler(OnComplete));
        mBackend.RemoveNavigateErrorHandler(new NavigateErrorCallback(OnNavigateError));
        mBackend.RemoveFrameEventHandler(new FrameEventCallback(OnFrameEvent));
        mBackend.RemoveRedirectHandler(new RedirectCallback(OnRedirect));
        mBackend.RemoveDownloadHandler(new DownloadCallback(OnDownload));
        mBackend.AddCompleteHandler(new CompleteEventHandler(OnComplete));
        mBackend.AddNavigateErrorHandler(new NavigateErrorCallback(OnNavigateError));
        mBackend.AddFrameEventHandler(new FrameEventCallback(OnFrameEvent));
        mBackend.AddRedirectHandler(new RedirectCallback(OnRedirect));
        mBackend.AddDownloadHandler(new DownloadCallback(OnDownload));
        // The settings call goes through Invoke, so it runs on the synchronizing thread and the
        // caller blocks until the backend's ApplySettings has returned.
        Invoke(new System.Action<CaptureSettings>(mBackend.ApplySettings), new object[] { args });
    }

    public void NavigateTo(string url)
    {
        // Blocks until the backend's NavigateTo has returned on the synchronizing thread.
        Invoke(new System.Action<string>(mBackend.NavigateTo), new object[] { url });
    }

    public void LoadHtml(string url)
    {
        Invoke(new System.Action<string>(mBackend.LoadHtml), new object[] { url });
    }

    public void Reset()
    {
        object result = Invoke(new VoidCallback(mBackend.Reset), new object[0]);
    }

    /// <summary>
    /// Unlike the other members this is called directly on the caller's thread, without
    /// marshalling.
    /// </summary>
    public bool IsBusy()
    {
        return mBackend.IsBusy();
    }

    public System.Drawing.Bitmap CaptureImage()
    {
        // A thread that has not answered the probe within 3000 ms makes this return null, so
        // callers must handle a null bitmap.
        if (!IsResponsive(3000))
            // Backend did not respond in time
            return null;

        // The as cast also yields null if the marshalled result is not a Bitmap.
        return Invoke(new ResultCallback<Bitmap>(mBackend.CaptureImage), new object[0]) as System.Drawing.Bitmap;
    }

    public string RunReadyScript(string expr)
    {
        // The script result comes back as object; the as cast returns null for any non-string
        // result.
        return Invoke(new GenericResultCallback<string, string>(mBackend.RunReadyScript), new object[] { expr }) as string;
    }

    public IntPtr GetDocumentHandle()
    {
        // The cast unboxes the returned object, so the marshalled call must return a boxed IntPtr.
        return (IntPtr)Invoke(new ResultCallback<IntPtr>(mBackend.GetDocumentHandle), new object[0]);
    }

    /// <summary>
    /// Lock-free add: read the current list, build a combined list, and publish it only if the
    /// field still holds the value read; if another thread changed it in between, CompareExchange
    /// returns that newer value and the loop retries on it, so no concurrent add is lost.
    /// </summary>
    public void AddCompleteHandler(CompleteEventHandler handler)
    {
        CompleteEventHandler xchg;
        CompleteEventHandler value = mCompleteHandler;
        CompleteEventHandler comparand;
        do
        {
            comparand = value;
            xchg = (CompleteEventHandler)Delegate.Combine(comparand, handler);
            // CompareExchange returns the value the field held before the call, which equals
            // comparand exactly when the swap took place.
            value = Interlocked.CompareExchange<CompleteEventHandler>(ref mCompleteHandler, xchg, comparand);
        }
        while (value != comparand);
    }

    /// <summary>
    /// Same loop with Delegate.Remove, which drops the last matching entry; removing a handler that
    /// is not present leaves the list unchanged, and removing the only one leaves the field null.
    /// </summary>
    public void RemoveCompleteHandler(CompleteEventHandler handler)
    {
        CompleteEventHandler xchg;
        CompleteEventHandler value = mCompleteHandler;
        CompleteEventHandler comparand;
        do
        {
            comparand = value;
            xchg = (CompleteEventHandler)Delegate.Remove(comparand, handler);
            value = Interlocked.CompareExchange<CompleteEventHandler>(ref mCompleteHandler, xchg, comparand);
        }
        while (value != comparand);
    }

    /// <summary>
    /// Same compare-and-swap add as AddCompleteHandler, on the navigate-error list.
    /// </summary>
    public void AddNavigateErrorHandler(NavigateErrorCallback handler)
    {
        NavigateErrorCallback xchg;
        NavigateErrorCallback value = mNavigateErrorHandler;
        NavigateErrorCallback comparand;
        do
        {
            comparand = value;
            xchg = (NavigateErrorCallback)Delegate.Combine(comparand, handler);
            value = Interlocked.CompareExchange<NavigateErrorCallback>(ref mNavigateErrorHandler, xchg, comparand);
        }
        while (value != comparand);
    }

    /// <summary>
    /// Same compare-and-swap removal as RemoveCompleteHandler, on the navigate-error list.
    /// </summary>
    public void RemoveNavigateErrorHandler(NavigateErrorCallback handler)
    {
        NavigateErrorCallback xchg;
        NavigateErrorCallback value = mNavigateErrorHandler;
        NavigateErrorCallback comparand;
        do
        {
            comparand = value;
            xchg = (NavigateErrorCallback)Delegate.Remove(comparand, handler);
            value = Interlocked.CompareExchange<NavigateErrorCallback>(ref mNavigateErrorHandler, xchg, comparand);
        }
        while (value != comparand);
    }

    /// <summary>
    /// Same compare-and-swap add, on the frame-event list.
    /// </summary>
    public void AddFrameEventHandler(FrameEventCallback handler)
    {
        FrameEventCallback xchg;
        FrameEventCallback value = mFrameEventHandler;
        FrameEventCallback comparand;
        do
        {
            comparand = value;
            xchg = (FrameEventCallback)Delegate.Combine(comparand, handler);
            value = Interlocked.CompareExchange<FrameEventCallback>(ref mFrameEventHandler, xchg, comparand);
        }
        while (value != comparand);
    }

    /// <summary>
    /// Same compare-and-swap removal, on the frame-event list.
    /// </summary>
    public void RemoveFrameEventHandler(FrameEventCallback handler)
    {
        FrameEventCallback xchg;
        FrameEventCallback value = mFrameEventHandler;
        FrameEventCallback comparand;
        do
        {
            comparand = value;
            xchg = (FrameEventCallback)Delegate.Remove(comparand, handler);
            value = Interlocked.CompareExchange<FrameEventCallback>(ref mFrameEventHandler, xchg, comparand);
        }
        while (value != comparand);
    }

    /// <summary>
    /// Same compare-and-swap add, on the redirect list.
    /// </summary>
    public void AddRedirectHandler(RedirectCallback handler)
    {
        RedirectCallback xchg;
        RedirectCallback value = mRedirectHandler;
        RedirectCallback comparand;
        do
        {
            comparand = value;
            xchg = (RedirectCallback)Delegate.Combine(comparand, handler);
            value = Interlocked.CompareExchange<RedirectCallback>(ref mRedirectHandler, xchg, comparand);
        }
        while (value != comparand);
    }

    /// <summary>
    /// Same compare-and-swap removal, on the redirect list.
    /// </summary>
    public void RemoveRedirectHandler(RedirectCallback handler)
    {
        RedirectCallback xchg;
        RedirectCallback value = mRedirectHandler;
        RedirectCallback comparand;
        do
        {
            comparand = value;
            xchg = (RedirectCallback)Delegate.Remove(comparand, handler);
            value = Interlocked.CompareExchange<RedirectCallback>(ref mRedirectHandler, xchg, comparand);
        }
        while (value != comparand);
    }

    /// <summary>
    /// Same compare-and-swap add, on the download list.
    /// </summary>
    public void AddDownloadHandler(DownloadCallback handler)
    {
        DownloadCallback xchg;
        DownloadCallback value = mDownloadHandler;
        DownloadCallback comparand;
        do
        {
            comparand = value;
            xchg = (DownloadCallback)Delegate.Combine(comparand, handler);
            value = Interlocked.CompareExchange<DownloadCallback>(ref mDownloadHandler, xchg, comparand);
        }
        while (value != comparand);
    }

    /// <summary>
    /// Same compare-and-swap removal, on the download list.
    /// </summary>
    public void RemoveDownloadHandler(DownloadCallback handler)
    {
        DownloadCallback xchg;
        DownloadCallback value = mDownloadHandler;
        DownloadCallback comparand;
        do
        {
            comparand = value;
            xchg = (DownloadCallback)Delegate.Remove(comparand, handler);
            value = Interlocked.CompareExchange<DownloadCallback>(ref mDownloadHandler, xchg, comparand);
        }
        while (value != comparand);
    }

    public void Dispose()
    {
        // Only when the synchronizing thread answers the probe within 3000 ms is the backend
        // disposed and Stop called on the callback.
        if (IsResponsive(3000))
        {
            // Dispose the backend on its own thread
            Invoke(new VoidCallback(this.mBackend.Dispose), new object[0]);

            // Call the callback
            if (mCallback != null)
                mCallback.Stop();
        }
        else if (mCallback != null)
        {
            // An unresponsive thread leaves the backend undisposed and Abort is called instead;
            // with no callback and no answer, Dispose does nothing.
            mCallback.Abort();
        }
    }

    #endregion

    #region Helper methods

    /// <summary>
    /// Invokes the delegate.
    /// </summary>
    /// <returns>The invoke.</returns>
    /// <param name="method">Method.</param>
    /// <param name="args">Arguments.</param>
    private object Invoke(Delegate method, object[] args)
    {
        // Blocks until the delegate has run on the synchronizing thread and returns its result as
        // object.
        return mSyncObject.Invoke(method, args);
    }

    /// <summary>
    /// Begins to invoke.
    /// </summary>
    /// <returns>The invoke.</returns>
    /// <param name="method">Method.</param>
    /// <param name="args">Arguments.</param>
    private IAsyncResult BeginInvoke(Delegate method, object[] args)
    {
        // Queues the delegate without waiting; IsResponsive uses this so it can time the call
        // itself.
        return mSyncObject.BeginInvoke(method, args);
    }

    /// <summary>
    /// Ends the invoke.
    /// </summary>
    /// <returns>The invoke.</returns>
    /// <param name="ar">Ar.</param>
    private object EndInvoke(IAsyncResult ar)
    {
        return mSyncObject.EndInvoke(ar);
    }

    /// <summary>
    /// Determines whether the synchronizing thread answers a call within the specified timeout.
    /// </summary>
    /// <returns><c>true</c> if the call completed in time; otherwise, <c>false</c>.</returns>
    /// <param name="timeout">Timeout.</param>
    private bool IsResponsive(int timeout)
    {
        // IsBusy serves as a cheap probe: its boolean result is never read, only whether the
        // queued call finished.
        var ar = BeginInvoke(new ResultCallback<bool>(mBackend.IsBusy), new object[0]);

        // Wait for the operation;
        ExpiryTimer gen = new ExpiryTimer(timeout);
        // Polls every millisecond until the call completes or the timer expires; with timeout 3000
        // that is roughly three seconds of polling at most.
        while (!ar.IsCompleted && !gen.IsExpired())
        {
            Thread.Sleep(1);
        }

        // Completion is read again after the loop, so a call that finishes only after expiry still
        // counts as unresponsive.
        return ar.IsCompleted;
    }

    /// <summary>
    /// Forwards the complete event.
    /// </summary>
    /// <param name="sender">Sender.</param>
    /// <param name="args">Arguments.</param>
    private void OnComplete(object sender, CompleteEventArgs args)
    {
        // Re-raises with this as sender, so subscribers see the proxy rather than the backend.
        if (mCompleteHandler != null)
            mCompleteHandler(this, args);
    }

    /// <summary>
    /// Forwards the navigate error event.
    /// </summary>
    /// <param name="sender">Sender.</param>
    /// <param name="args">Arguments.</param>
    private void OnNavigateError(object sender, ItemEventArgs args)
    {
        // Forwards the backend's navigate-error event to the proxy's subscribers, with the proxy
        // as sender.
        if (mNavigateErrorHandler != null)
            mNavigateErrorHandler(this, args);
    }

    /// <summary>
    /// Forwards the frame event.
    /// </summary>
    /// <param name="sender">Sender.</param>
    /// <param name="args">Arguments.</param>
    private void OnFrameEvent(object sender, IndexEventArgs args)
    {
        // Forwards frame events the same way.
        if (mFrameEventHandler != null)
            mFrameEventHandler(this, args);
    }

    /// <summary>
    /// Forwards the redirect event.
    /// </summary>
    /// <param name="sender">Sender.</param>
    /// <param name="args">Arguments.</param>
    private void OnRedirect(object sender, TextEventArgs args)
    {
        // Forwards redirect events the same way.
        if (mRedirectHandler != null)
            mRedirectHandler(this, args);
    }

    /// <summary>
    /// Forwards the download event.
    /// </summary>
    /// <param name="sender">Sender.</param>
    /// <param name="args">Arguments.</param>
    private void OnDownload(object sender, RenderEventArgs args)
    {
        // Forwards download events the same way.
        if (mDownloadHandler != null)
            mDownloadHandler(this, args);
    }

    #endregion
}
