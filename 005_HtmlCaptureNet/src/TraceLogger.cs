/*
 * Gates diagnostic messages by one process-wide TraceLevel, which is Error by default. Each Log
 * method formats its message with string.Format, adds a prefix, and writes it under one category
 * through Trace.WriteLineIf when the current level is at least the method's own. Defining TRACE
 * keeps those conditional Trace calls compiled in.
 */
#define TRACE

using System.Diagnostics;

internal static class TraceLogger
{
    private static TraceLevel m_TraceLevel = TraceLevel.Error;

    public static TraceLevel GetLevel()
    {
        return m_TraceLevel;
    }

    public static void SetLevel(TraceLevel level)
    {
        m_TraceLevel = level;
    }

    public static void LogVerbose(string msg, params object[] args)
    {
        // The message is formatted before the level is checked, so suppressed calls still pay for
        // string.Format.
        System.Diagnostics.Trace.WriteLineIf(m_TraceLevel >= TraceLevel.Verbose, "** HtmlCapture.Net: " + string.Format(msg, args), "HtmlRenderer");
    }

    public static void LogInfo(string msg, params object[] args)
    {
        System.Diagnostics.Trace.WriteLineIf(m_TraceLevel >= TraceLevel.Info, "** HtmlCapture.Net: " + string.Format(msg, args), "HtmlRenderer");
    }

    public static void LogWarning(string msg, params object[] args)
    {
        System.Diagnostics.Trace.WriteLineIf(m_TraceLevel >= TraceLevel.Warning, "** HtmlCapture.Net: " + string.Format(msg, args), "HtmlRenderer");
    }

    public static void LogError(string msg, params object[] args)
    {
        System.Diagnostics.Trace.WriteLineIf(m_TraceLevel >= TraceLevel.Error, "** HtmlCapture.Net: " + string.Format(msg, args), "HtmlRenderer");
    }
}
