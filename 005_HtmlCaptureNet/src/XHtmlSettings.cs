/*
 * Sets up process-wide embedded browser settings once, hands out browser instances wrapped for
 * capture, and parses rectangle bounds from text. IeFeatureManager keeps one shared default
 * instance and guards initialization, acquisition and disposal with a single static lock.
 * Initialize must run before AcquireBrowser, and Dispose returns the manager to its uninitialized
 * state. BoundsValue turns a string of four numbers into a RectangleF.
 */
using System;
using System.Drawing;
using System.Globalization;
using Microsoft.Win32;
using Syteren.HtmlCaptureNet;
using Syteren.HtmlCaptureNet.IE;

/// <summary>
/// Manages browser feature settings and hands out browser instances
/// </summary>
internal sealed class IeFeatureManager : System.IDisposable, IBrowserPool
{
    private bool initialized;
    /// <summary>
    /// Created lazily by GetInstance; instances made through the public constructor are separate
    /// from it but share lockObject.
    /// </summary>
    private static IeFeatureManager defaultRef;

    /// <summary>
    /// Constructor
    /// </summary>
    public IeFeatureManager()
    {
    }

    /// <summary>
    /// Static, so every instance serializes on the same lock.
    /// </summary>
    private static readonly object lockObject = new object();

    /// <summary>
    /// Retrieve default manager instance
    /// </summary>
    public static IeFeatureManager GetInstance()
    {
        IeFeatureManager defaultInstance;
        lock(lockObject)
        {
            if (defaultRef==null)
            {
                defaultRef = new IeFeatureManager();
            }
            defaultInstance = defaultRef;
        }
        return defaultInstance;
    }

    /// <summary>
    /// Retrieve the identifier
    /// </summary>
    public string Identifier()
    {
        return StringTable.ResolveString(-1508985560);
    }

    /// <summary>
    /// Retrieve a value indicating whether the manager is initialized
    /// </summary>
    public bool HasBrowser()
    {
        lock(lockObject)
        {
            return initialized;
        }
    }

    /// <summary>
    /// Initialize browser settings
    /// </summary>
    public void Initialize()
    {
        lock(lockObject)
        {
            // Repeated calls return without reopening the session.
            if (initialized)
            {
                return;
            }

            string initializeString = StringTable.ResolveString(-1508985133);
            TraceLogger.LogInfo(initializeString, new object[0]);

            try
            {
                InternetSession3.Open();

                NativeMethods.CoInternetSetFeatureEnabled(21u, 2u, true);
                NativeMethods.CoInternetSetFeatureEnabled(20u, 2u, false);
                NativeMethods.CoInternetSetFeatureEnabled(9u, 2u, false);
                NativeMethods.CoInternetSetFeatureEnabled(19u, 2u, false);

                // Registry failures are only logged, so initialization still succeeds; the value
                // is stored under a name taken from the current process's main module file.
                try
                {
                    RegistryKey k = Registry.CurrentUser;
                    k = k.CreateSubKey(StringTable.ResolveString(-1508985093));
                    k.SetValue(System.Diagnostics.Process.GetCurrentProcess().MainModule.ModuleName, 32768);
                    // 0x8000
                }
                catch (Exception e)
                {
                    TraceLogger.LogWarning(StringTable.ResolveString(-1508985262) + e.Message, new object[0]);
                }
            }
            catch (Exception e)
            {
                // Any other failure is wrapped and rethrown before initialized is set, so a later
                // call can retry.
                throw new HtmlCaptureException(StringTable.ResolveString(-1508985242), e);
            }
        
            initialized = true;
        }
    }

    /// <summary>
    /// Retrieve a new browser instance
    /// </summary>
    public IBrowser AcquireBrowser()
    {
        IBrowser c;
        lock(lockObject)
        {
            if (!initialized)
            {
                throw new System.InvalidOperationException(StringTable.ResolveString(-1508985295));
            }

            // Each call starts a new host and creates the browser on its UI thread; the proxy
            // receives the browser twice, plus the host.
            SceneHost host = new SceneHost();
            host.Start();
            IEBrowser v = host.CreateOnUiThread<IEBrowser>();
            if (v==null)
            {
                throw new HtmlCaptureException(StringTable.ResolveString(-1508984891));
            }
            c = new CaptureProxy(v,v,host);
        }
        return c;
    }		

    /// <summary>
    /// Dispose settings
    /// </summary>
    public void Dispose()
    {
        lock(lockObject)
        {
            TraceLogger.LogInfo(StringTable.ResolveString(-1508984854), new object[0]);

            InternetSession3.Close();

            // After this, AcquireBrowser throws until Initialize runs again.
            initialized = false;
        }
    }

}

internal struct BoundsValue {
    public bool HasBounds;
    public RectangleF Bounds;

    /// <summary>
    /// Returns false for null input, a token that does not parse, or a count other than four; e is
    /// written only on success, so the caller's value is kept otherwise.
    /// </summary>
    public static bool TryParse(string s, ref BoundsValue e)
    {
        if (s==null)
        {
            return false;
        }

        float[] f = new float[4];

        int i = 0;

        try
        {
            string text = s;

            char[] separators = {' ','\r','\n','\t',','};
            string[] nc = text.Split(separators);
            for (int k=0;k<nc.Length;k++)
            {
                string c = nc[k];

                // Consecutive separators produce empty tokens, which are skipped; a fifth number
                // overflows f, and the exception is caught as a failure. For example, "10, 20
                // 30,40" yields X=10, Y=20, Width=30, Height=40.
                if (c!=string.Empty)
                {
                    f[i++] = float.Parse(c, CultureInfo.InvariantCulture);
                }
            }
        }
        catch
        {
            return false;
        }


        if (i != 4)
        {
            return false;
        }

        e.Bounds = new RectangleF(f[0],f[1],f[2],f[3]);
        e.HasBounds = true;

        return true;
    }
}
