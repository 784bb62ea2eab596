/*
 * Disposable browser source that identifies itself, initializes, and hands out browsers.
 */
using System;

internal interface IBrowserPool : System.IDisposable
{
    string Identifier();
    bool HasBrowser();
    void Initialize();
    IBrowser AcquireBrowser();
}
