/*
 * Keeps named interval timers in one static dictionary. It reads ticks from the Windows
 * high-resolution counter and converts them to milliseconds using the frequency fetched once in
 * the static constructor. StartTimer records a start tick, StopTimer closes the interval and adds
 * it to a running total and count, and the getters return 0 for unknown names.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

/// <summary>
/// 高分解能カウンタを使った名前付きタイマー
/// </summary>
internal sealed class PerfTimer
{
    private static long frequency;
    private static Dictionary<string, TimerEntry> timers;

    [DllImport("KERNEL32", EntryPoint = "QueryPerformanceCounter")]
    private static extern bool QueryPerformanceCounter(out long count);

    [DllImport("Kernel32.dll", EntryPoint = "QueryPerformanceFrequency")]
    private static extern bool QueryPerformanceFrequency(out long frequency);

    static PerfTimer()
    {
        timers = new Dictionary<string, TimerEntry>();
        // If the frequency cannot be read, the static constructor throws, so every use of the
        // class fails with a TypeInitializationException.
        if (!QueryPerformanceFrequency(out frequency))
        {
            throw new Exception(StringTable.ResolveString(-1508994538));
        }
    }

    public static void StartTimer(string name)
    {
        long now;
        QueryPerformanceCounter(out now);
        // Restarting a known name only moves its start tick, keeping count and total so that
        // cycles accumulate.
        if (timers.ContainsKey(name))
        {
            TimerEntry current = timers[name];
            current.StartTicks = now;
            return;
        }
        TimerEntry entry = new TimerEntry();
        entry.StartTicks = now;
        timers.Add(name, entry);
    }

    public static void StopTimer(string name)
    {
        long now;
        QueryPerformanceCounter(out now);
        if (!timers.ContainsKey(name))
        {
            return;
        }
        TimerEntry entry = timers[name];
        entry.Count++;
        entry.StopTicks = now;
        // Each stop adds the span since the last start, so stopping twice after one start adds
        // that span twice.
        entry.TotalTicks += entry.StopTicks - entry.StartTicks;
    }

    public static double GetLastElapsedMs(string name)
    {
        if (!timers.ContainsKey(name))
        {
            return 0d;
        }
        TimerEntry entry = timers[name];
        // With frequency 10,000,000 and a 2,500,000-tick interval, the result is 2,500,000 /
        // 10,000,000 × 1000 = 250 ms.
        return (double)(entry.StopTicks - entry.StartTicks) / frequency * 1000d;
    }

    public static double GetTotalMs(string name)
    {
        if (!timers.ContainsKey(name))
        {
            return 0d;
        }
        TimerEntry entry = timers[name];
        return (double)entry.TotalTicks / frequency * 1000d;
    }

    public static double GetAverageMs(string name)
    {
        if (!timers.ContainsKey(name))
        {
            return 0d;
        }
        TimerEntry entry = timers[name];
        if (entry.Count == 0)
        {
            return 0d;
        }
        // TotalTicks / Count is integer division, so the average is truncated to whole ticks
        // before conversion.
        return (double)(entry.TotalTicks / entry.Count) / frequency * 1000d;
    }

    public static int GetCount(string name)
    {
        if (!timers.ContainsKey(name))
        {
            return 0;
        }
        return timers[name].Count;
    }

    public static void ResetTimer(string name)
    {
        if (!timers.ContainsKey(name))
        {
            return;
        }
        TimerEntry entry = timers[name];
        entry.Count = 0;
        entry.StartTicks = 0L;
        entry.StopTicks = 0L;
        entry.TotalTicks = 0L;
    }

    /// <summary>
    /// Being a class, the entry fetched from the dictionary is the stored object, so field updates
    /// need no write-back.
    /// </summary>
    private sealed class TimerEntry
    {
        public long StartTicks;
        public long StopTicks;
        public int Count;
        public long TotalTicks;
    }
}
