/*
 * Abstracts a disposable browser that takes capture settings, navigates to a URL or loads raw
 * HTML, reports whether it is busy, captures a bitmap, runs a ready script and exposes a document
 * handle. Events come through paired add and remove methods, and SnapShooter attaches its complete
 * and navigate-error handlers only around one load.
 */
using System;

internal interface IBrowser : System.IDisposable {
    void ApplySettings(CaptureSettings p0);
    void NavigateTo(string p0);
    void LoadHtml(string p0);
    void Reset();
    bool IsBusy();
    System.Drawing.Bitmap CaptureImage();
    string RunReadyScript(string p0);
    System.IntPtr GetDocumentHandle();
    void AddCompleteHandler(Syteren.HtmlCaptureNet.CompleteEventHandler p0);
    void RemoveCompleteHandler(Syteren.HtmlCaptureNet.CompleteEventHandler p0);
    void AddNavigateErrorHandler(NavigateErrorCallback p0);
    void RemoveNavigateErrorHandler(NavigateErrorCallback p0);
    void AddFrameEventHandler(FrameEventCallback p0);
    void RemoveFrameEventHandler(FrameEventCallback p0);
    void AddRedirectHandler(RedirectCallback p0);
    void RemoveRedirectHandler(RedirectCallback p0);
    void AddDownloadHandler(DownloadCallback p0);
    void RemoveDownloadHandler(DownloadCallback p0);
}
