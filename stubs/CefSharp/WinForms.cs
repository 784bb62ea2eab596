// Stand-in for CefSharp's WinForms browser control and settings: a plain control that draws
// nothing. It fetches the address it is given (once its handle exists, as the real control
// does), keeps the status and source, and raises the load events the forms handle. It runs no
// JavaScript: scripts queued for the page are not run and bound objects are not called.
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Threading.Tasks;
using System.Windows.Forms;
using CefSharp.Handler;

namespace CefSharp.WinForms
{
    public class CefSettings : CefSettingsBase
    {
    }

    public class ChromiumWebBrowser : Control, IWebBrowser
    {
        private string m_pendingUrl;
        private int m_statusCode;
        private string m_source = "";

        public event EventHandler<LoadingStateChangedEventArgs> LoadingStateChanged;
        public event EventHandler<ConsoleMessageEventArgs> ConsoleMessage;

        public bool ActivateBrowserOnCreation { get; set; }
        public LoadHandler LoadHandler { get; set; }
        public string Address { get; private set; }
        public JavascriptObjectRepository JavascriptObjectRepository { get; } = new JavascriptObjectRepository();

        public void LoadUrl(string url)
        {
            Address = url;
            if (IsHandleCreated)
                StartLoad(url);
            else
                m_pendingUrl = url;
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            if (m_pendingUrl != null)
            {
                StartLoad(m_pendingUrl);
                m_pendingUrl = null;
            }
        }

        // Like the real engine, the load runs off the UI thread and its events come from there.
        private void StartLoad(string url)
        {
            Task.Run(() =>
            {
                LoadingStateChanged?.Invoke(this, new LoadingStateChangedEventArgs(true));
                Fetch(url);
                LoadingStateChanged?.Invoke(this, new LoadingStateChangedEventArgs(false));
            });
        }

        private void Fetch(string url)
        {
            m_statusCode = 0;
            m_source = "";
            try
            {
                using (WebResponse response = WebRequest.Create(url).GetResponse())
                    Read(response);
            }
            catch (WebException ex) when (ex.Response is HttpWebResponse)
            {
                // An HTTP error status still loads its page, as in a browser.
                using (ex.Response)
                    Read(ex.Response);
            }
            catch (WebException ex)
            {
                LoadHandler?.RaiseLoadError(this, new LoadErrorEventArgs(ex.Status));
            }
            catch (Exception ex) when (ex is UriFormatException || ex is NotSupportedException || ex is IOException)
            {
                LoadHandler?.RaiseLoadError(this, new LoadErrorEventArgs(WebExceptionStatus.UnknownError));
            }
        }

        private void Read(WebResponse response)
        {
            m_statusCode = response is HttpWebResponse http ? (int)http.StatusCode : 0;
            using (var reader = new StreamReader(response.GetResponseStream(), Encoding.UTF8))
                m_source = reader.ReadToEnd();
        }

        public Task<NavigationEntry> GetVisibleNavigationEntryAsync() => Task.FromResult(new NavigationEntry { HttpStatusCode = m_statusCode });

        public Task<string> GetSourceAsync() => Task.FromResult(m_source);

        // No script engine: the script is not run.
        public void ExecuteScriptAsyncWhenPageLoaded(string script, bool oneTime = true)
        {
        }

        public CookieManager GetCookieManager() => new CookieManager();

        public DevTools.DevToolsClient GetDevToolsClient() => new DevTools.DevToolsClient();
    }
}

namespace CefSharp
{
    /// <summary>The objects a page may bind by name; with no page script to call them, nothing is kept.</summary>
    public class JavascriptObjectRepository
    {
        public void Register(string name, object objectToBind, bool isAsync = false, BindingOptions options = null)
        {
        }
    }

    /// <summary>The control keeps no cookies (each fetch is a fresh request), so there is none to delete.</summary>
    public class CookieManager
    {
        public bool DeleteCookies() => true;
    }
}

namespace CefSharp.DevTools
{
    /// <summary>The control keeps no storage or history, so these have nothing to clear, and a client holds nothing to release.</summary>
    public class DevToolsClient : IDisposable
    {
        public StorageClient Storage { get; } = new StorageClient();
        public PageClient Page { get; } = new PageClient();

        public void Dispose()
        {
        }
    }

    public class StorageClient
    {
        public Task ClearDataForOriginAsync(string origin, string storageTypes) => Task.CompletedTask;
    }

    public class PageClient
    {
        public Task ResetNavigationHistoryAsync() => Task.CompletedTask;
    }
}
