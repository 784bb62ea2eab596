using System.Collections.Generic;
using System.Runtime.InteropServices;
using System;

/// <summary>
///     High resolution timer.
/// </summary>
internal sealed class TimingStats {
    /// <summary>
    ///     Windows API: Query the performance counter
    /// </summary>
    [DllImport("KERNEL32", EntryPoint = "QueryPerformanceCounter")]
    private static extern bool QueryPerformanceCounter(out long lpPerformanceCount);

    /// <summary>
    ///     Windows API: Query the performance counter frequency.
    /// </summary>
    [DllImport("Kernel32.dll", EntryPoint = "QueryPerformanceFrequency")]
    private static extern bool QueryPerformanceFrequency(out long frequency);

    /// <summary>
    ///     Performance counter frequency.
    /// </summary>
    private static long frequency;

    /// <summary>
    ///     Timers.
    /// </summary>
    private static Dictionary<string, TimingEntry> timers;

    /// <summary>
    ///     Static constructor.
    /// </summary>
    static TimingStats() {
        // The frequency is read once for the process; every millisecond conversion divides by it,
        // so construction fails outright rather than leave it at zero.
        timers = new Dictionary<string, TimingEntry>();
        if (!QueryPerformanceFrequency(out frequency)) {
            throw new Exception(StringTable.ResolveString(-1508994538));
        }
    }

    /// <summary>
    ///     Start a timer.
    /// </summary>
    /// <param name="name">
    ///     Name of the timer.
    /// </param>
    public static void Start(string name) {
        long t;
        // The counter is read before the dictionary lookup so that lookup time is not counted
        // inside the measured interval.
        QueryPerformanceCounter(out t);

        TimingEntry timer;
        if (!timers.ContainsKey(name)) {
            timer = new TimingEntry();
            timers.Add(name, timer);
        } else {
            timer = timers[name];
        }
        // Restarting a running timer overwrites the start tick; the earlier start is dropped and
        // not counted.
        timer.StartTicks = t;
    }

    /// <summary>
    ///     Stop a timer.
    /// </summary>
    /// <param name="name">
    ///     Name of the timer.
    /// </param>
    public static void Stop(string name) {
        long t;
        // The counter is read first so the lookup cost is not added to the interval.
        QueryPerformanceCounter(out t);

        // Stopping a name that was never started is ignored and creates no entry.
        if (!timers.ContainsKey(name)) {
            return;
        }

        TimingEntry timer = timers[name];
        timer.StopTicks = t;
        // Count and total only grow on Stop, so a started but unstopped run adds nothing to the
        // total or the average.
        timer.Count++;
        timer.TotalTicks += timer.StopTicks - timer.StartTicks;
    }

    /// <summary>
    ///     Length of the last instance.
    /// </summary>
    /// <param name="name">
    ///     Name of the timer.
    /// </param>
    /// <returns>
    ///     Time in milliseconds.
    /// </returns>
    public static double GetLastMilliseconds(string name) {
        if (!timers.ContainsKey(name)) {
            return 0;
        }
        TimingEntry timer = timers[name];

        // Ticks divided by ticks per second, times 1000; 3,000 ticks at a 1,000,000 Hz frequency
        // gives 3 ms.
        return (double)(timer.StopTicks - timer.StartTicks) / (double)frequency * 1000;
    }

    /// <summary>
    ///     Total accumulated time of a timer.
    /// </summary>
    /// <param name="name">
    ///     Name of the timer.
    /// </param>
    /// <returns>
    ///     Time in milliseconds.
    /// </returns>
    public static double GetTotalMilliseconds(string name) {
        if (!timers.ContainsKey(name)) {
            return 0;
        }
        TimingEntry timer = timers[name];

        return (double)timer.TotalTicks / (double)frequency * 1000;
    }

    /// <summary>
    ///     Average time per instance of a timer.
    /// </summary>
    /// <param name="name">
    ///     Name of the timer.
    /// </param>
    /// <returns>
    ///     Time in milliseconds.
    /// </returns>
    public static double GetAverageMilliseconds(string name) {
        if (!timers.ContainsKey(name)) {
            return 0;
        }
        TimingEntry timer = timers[name];

        // Guards the integer division against a zero count after Reset or before any Stop.
        if (timer.Count == 0) {
            return 0;
        }

        // Ticks are divided as integers before conversion, so the average drops any fraction of a
        // tick; 10 ticks over 3 runs counts as 3.
        return (double)(timer.TotalTicks / timer.Count) / (double)frequency * 1000;
    }

    /// <summary>
    ///     Number of instances of a timer.
    /// </summary>
    /// <param name="name">
    ///     Name of the timer.
    /// </param>
    /// <returns>
    ///     Number of instances.
    /// </returns>
    public static int GetCount(string name) {
        if (!timers.ContainsKey(name)) {
            return 0;
        }
        TimingEntry timer = timers[name];

        return timer.Count;
    }

    /// <summary>
    ///     Reset a timer.
    /// </summary>
    /// <param name="name">
    ///     Name of the timer.
    /// </param>
    public static void Reset(string name) {
        if (!timers.ContainsKey(name)) {
            return;
        }
        TimingEntry timer = timers[name];

        // The entry is kept in the dictionary, so a reset name still returns zeros rather than
        // being unknown.
        timer.Count = 0;
        timer.StartTicks = 0;
        timer.StopTicks = 0;
        timer.TotalTicks = 0;
    }

    /// <summary>
    ///     Single timer.
    /// </summary>
    private sealed class TimingEntry {
        /// <summary>
        ///     Start tick.
        /// </summary>
        public long StartTicks;

        /// <summary>
        ///     Stop tick.
        /// </summary>
        public long StopTicks;

        /// <summary>
        ///     Instance count.
        /// </summary>
        public int Count;

        /// <summary>
        ///     Total ticks.
        /// </summary>
        public long TotalTicks;
    }
}
