/*
 * Times named code sections with the Windows high-resolution performance counter, keeping one
 * shared static entry per name. Start records the counter reading for a name and creates the entry
 * on first use. Stop records the end reading, adds the span to a running total and bumps a count.
 * The getters convert ticks to milliseconds by dividing by the counter frequency and multiplying
 * by 1000. A name that was never started gives 0 from every getter, and Stop on such a name does
 * nothing.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
internal sealed class PerformanceTimer
{
	private sealed class TimerEntry
	{
		public long StartTicks;
		public long StopTicks;
		public int Count;
		public long TotalTicks;
	}
	/// <summary>
	/// Counter ticks per second, read once during type initialization; that initialization throws
	/// if the frequency query fails.
	/// </summary>
	private static long frequency;
	private static Dictionary<string, PerformanceTimer.TimerEntry> timers;
	[DllImport("KERNEL32")]
	private static extern bool QueryPerformanceCounter(out long p0);
	[DllImport("Kernel32.dll")]
	private static extern bool QueryPerformanceFrequency(out long p0);
	static PerformanceTimer()
	{
		PerformanceTimer.timers = new Dictionary<string, PerformanceTimer.TimerEntry>();
		if (!PerformanceTimer.QueryPerformanceFrequency(out PerformanceTimer.frequency))
		{
			throw new System.Exception(StringTable.ResolveString(-1508994538));
		}
	}
	public PerformanceTimer()
	{
	}
	public static void Start(string name)
	{
		long num;
		PerformanceTimer.QueryPerformanceCounter(out num);
		if (!PerformanceTimer.timers.ContainsKey(name))
		{
			PerformanceTimer.TimerEntry entry = new PerformanceTimer.TimerEntry();
			entry.StartTicks = num;
			PerformanceTimer.timers.Add(name, entry);
			return;
		}
		// Restarting an existing name only moves StartTicks, so Count and TotalTicks keep
		// accumulating across runs.
		PerformanceTimer.TimerEntry existing = PerformanceTimer.timers[name];
		existing.StartTicks = num;
	}
	public static void Stop(string name)
	{
		long num;
		PerformanceTimer.QueryPerformanceCounter(out num);
		if (!PerformanceTimer.timers.ContainsKey(name))
		{
			return;
		}
		PerformanceTimer.TimerEntry entry = PerformanceTimer.timers[name];
		entry.Count++;
		entry.StopTicks = num;
		entry.TotalTicks += entry.StopTicks - entry.StartTicks;
	}
	public static double GetElapsedMilliseconds(string name)
	{
		if (!PerformanceTimer.timers.ContainsKey(name))
		{
			return 0.0;
		}
		PerformanceTimer.TimerEntry entry = PerformanceTimer.timers[name];
		// Reflects only the latest Start/Stop pair; for example, 30,000 ticks at a 10,000,000 Hz
		// frequency gives 3 ms.
		return (double)(entry.StopTicks - entry.StartTicks) / (double)PerformanceTimer.frequency * 1000.0;
	}
	public static double GetTotalMilliseconds(string name)
	{
		if (!PerformanceTimer.timers.ContainsKey(name))
		{
			return 0.0;
		}
		PerformanceTimer.TimerEntry entry = PerformanceTimer.timers[name];
		return (double)entry.TotalTicks / (double)PerformanceTimer.frequency * 1000.0;
	}
	public static double GetAverageMilliseconds(string name)
	{
		if (!PerformanceTimer.timers.ContainsKey(name))
		{
			return 0.0;
		}
		PerformanceTimer.TimerEntry entry = PerformanceTimer.timers[name];
		if (entry.Count == 0)
		{
			return 0.0;
		}
		// The long division truncates before scaling, so 10 ticks over 3 runs averages 3 ticks.
		return (double)(entry.TotalTicks / (long)entry.Count) / (double)PerformanceTimer.frequency * 1000.0;
	}
	public static int GetCount(string name)
	{
		if (!PerformanceTimer.timers.ContainsKey(name))
		{
			return 0;
		}
		PerformanceTimer.TimerEntry entry = PerformanceTimer.timers[name];
		return entry.Count;
	}
	/// <summary>
	/// Zeroes the entry but keeps the name, so the getters return 0 until the next Start/Stop.
	/// </summary>
	public static void Reset(string name)
	{
		if (PerformanceTimer.timers.ContainsKey(name))
		{
			PerformanceTimer.TimerEntry entry = PerformanceTimer.timers[name];
			entry.Count = 0;
			entry.StartTicks = 0L;
			entry.StopTicks = 0L;
			entry.TotalTicks = 0L;
		}
	}
}
