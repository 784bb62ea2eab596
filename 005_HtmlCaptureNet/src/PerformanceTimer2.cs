/*
 * Keeps named timers in a static dictionary, timed with the Windows high-resolution performance
 * counter. Start marks a start count and creates the entry on first use; Stop adds the span since
 * that mark to a running total and counts a hit. The queries convert ticks to milliseconds using
 * the frequency read once at type initialization, and they return 0 for unknown names.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

internal sealed class PerformanceTimer2
{
	private sealed class TimerEntry
	{
		public long StartTicks;

		public long StopTicks;

		public int Hits;

		public long TotalTicks;
	}

	private static long frequency;

	private static Dictionary<string, TimerEntry> timers;

	[DllImport("KERNEL32")]
	private static extern bool QueryPerformanceCounter(out long lpPerformanceCount);

	[DllImport("Kernel32.dll")]
	private static extern bool QueryPerformanceFrequency(out long lpFrequency);

	static PerformanceTimer2()
	{
		timers = new Dictionary<string, TimerEntry>();
		// If the frequency cannot be read, the type initializer throws, so every later use of the
		// class fails with TypeInitializationException.
		if (!QueryPerformanceFrequency(out frequency))
		{
			throw new Exception(StringTable.ResolveString(-1508994538));
		}
	}

	public static void Start(string e)
	{
		long ticks;
		QueryPerformanceCounter(out ticks);
		// A repeated Start only moves the start mark; the hits and total already recorded are
		// kept.
		if (timers.ContainsKey(e))
		{
			timers[e].StartTicks = ticks;
			return;
		}
		TimerEntry entry = new TimerEntry();
		entry.StartTicks = ticks;
		timers.Add(e, entry);
	}

	public static void Stop(string e)
	{
		long ticks;
		QueryPerformanceCounter(out ticks);
		// Stop for a name that was never started is ignored. Each Stop adds the span from the
		// latest Start, so two Stops after one Start count that start twice.
		if (!timers.ContainsKey(e))
		{
			return;
		}
		TimerEntry entry = timers[e];
		entry.Hits++;
		entry.StopTicks = ticks;
		entry.TotalTicks += entry.StopTicks - entry.StartTicks;
	}

	public static double LastElapsedMilliseconds(string e)
	{
		if (!timers.ContainsKey(e))
		{
			return 0.0;
		}
		TimerEntry entry = timers[e];
		// Example: with a frequency of 10,000,000 and a last span of 25,000,000 ticks, the result
		// is 2500 ms.
		return (double)(entry.StopTicks - entry.StartTicks) / (double)frequency * 1000.0;
	}

	public static double TotalMilliseconds(string e)
	{
		if (!timers.ContainsKey(e))
		{
			return 0.0;
		}
		TimerEntry entry = timers[e];
		return (double)entry.TotalTicks / (double)frequency * 1000.0;
	}

	public static double AverageMilliseconds(string e)
	{
		if (!timers.ContainsKey(e))
		{
			return 0.0;
		}
		TimerEntry entry = timers[e];
		if (entry.Hits == 0)
		{
			return 0.0;
		}
		// Ticks are divided as integers before the conversion, so any fraction of a tick is
		// dropped: 10 ticks over 3 hits gives 3 ticks.
		return (double)(entry.TotalTicks / entry.Hits) / (double)frequency * 1000.0;
	}

	public static int Count(string e)
	{
		if (!timers.ContainsKey(e))
		{
			return 0;
		}
		TimerEntry entry = timers[e];
		return entry.Hits;
	}

	public static void Reset(string e)
	{
		if (!timers.ContainsKey(e))
		{
			return;
		}
		// The entry is zeroed but its key is kept, so the next Start reuses the same entry.
		TimerEntry entry = timers[e];
		entry.Hits = 0;
		entry.StartTicks = 0L;
		entry.StopTicks = 0L;
		entry.TotalTicks = 0L;
	}
}
