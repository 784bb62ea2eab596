using System;
using System.Runtime.InteropServices;
using System.Collections.Generic;

/// <summary>
/// High precision profiler.
/// </summary>
internal sealed class ProfileTimer
{
	[DllImport("KERNEL32")]
	private static extern bool QueryPerformanceCounter(out long p0);
	[DllImport("Kernel32.dll")]
	private static extern bool QueryPerformanceFrequency(out long p0);

	private sealed class TimingEntry
	{
		public long StartTicks;
		public long EndTicks;
		public int Count;
		public long TotalTicks;
	}

	private static long frequency;
	/// <summary>
	/// Shared static dictionary with no locking, so all calls must come from one thread.
	/// </summary>
	private static Dictionary<string, TimingEntry> entries;

	static ProfileTimer()
	{
		entries = new Dictionary<string, TimingEntry>();
		// The frequency is read once and divides every result, so the type fails to initialize
		// rather than divide by zero later.
		if (!QueryPerformanceFrequency(out frequency))
		{
			throw new Exception(StringTable.ResolveString(-1508994538));
		}
	}
	/// <summary>
	/// Start profile.
	/// </summary>
	/// <param name="key">key for the result</param>
	public static void Start(string key)
	{
		long ticks;
		QueryPerformanceCounter(out ticks);
		// Restarting a key keeps Count and TotalTicks, letting repeated runs accumulate.
		if (!entries.ContainsKey(key))
		{
			TimingEntry val = new TimingEntry();
			val.StartTicks = ticks;
			entries.Add(key, val);
		}
		else
		{
			TimingEntry val2 = entries[key];
			val2.StartTicks = ticks;
		}
	}
	/// <summary>
	/// End profile.
	/// </summary>
	/// <param name="key">key to store the result</param>
	public static void Stop(string key)
	{
		long ticks;
		QueryPerformanceCounter(out ticks);
		// An unknown key is ignored, so Stop never creates an entry.
		if (entries.ContainsKey(key))
		{
			TimingEntry val = entries[key];
			val.Count++;
			val.EndTicks = ticks;
			// Stop without a prior Start adds ticks measured from zero or from an earlier start,
			// so Start and Stop must be paired per key.
			val.TotalTicks += val.EndTicks - val.StartTicks;
		}
	}
	/// <summary>
	/// Retrieve profile result.(In milliseconds)
	/// </summary>
	/// <param name="key">key for the result</param>
	/// <returns></returns>
	public static double GetLastElapsedMs(string key)
	{
		if (entries.ContainsKey(key))
		{
			TimingEntry val = entries[key];
			// Uses only the latest Start/Stop pair; a Start without a matching Stop gives a
			// negative or stale value.
			return (double)(val.EndTicks - val.StartTicks) / (double)frequency * 1000.0;
		}
		return 0.0;
	}
	/// <summary>
	/// Retrieve profile result.(In milliseconds)
	/// </summary>
	/// <param name="key">key for the result</param>
	/// <returns></returns>
	public static double GetTotalMs(string key)
	{
		if (entries.ContainsKey(key))
		{
			TimingEntry val = entries[key];
			return (double)val.TotalTicks / (double)frequency * 1000.0;
		}
		return 0.0;
	}
	/// <summary>
	/// Retrieve profile result.(In milliseconds)
	/// </summary>
	/// <param name="key">key for the result</param>
	/// <returns></returns>
	public static double GetAverageMs(string key)
	{
		if (entries.ContainsKey(key))
		{
			TimingEntry val = entries[key];
			if (val.Count == 0)
			{
				return 0.0;
			}
			// TotalTicks / Count is integer division, so the average is truncated to whole ticks
			// before conversion; 1000 ticks over 3 runs gives 333.
			return (double)(val.TotalTicks / val.Count) / (double)frequency * 1000.0;
		}
		return 0.0;
	}
	public static int GetCount(string key)
	{
		if (entries.ContainsKey(key))
		{
			TimingEntry val = entries[key];
			return val.Count;
		}
		return 0;
	}
	/// <summary>
	/// Clear the specified key.
	/// </summary>
	/// <param name="key">Key to clear.</param>
	public static void Reset(string key)
	{
		if (entries.ContainsKey(key))
		{
			TimingEntry val = entries[key];
			// The entry stays in the dictionary, so GetCount returns zero afterwards, not a
			// missing key.
			val.Count = 0;
			val.StartTicks = 0L;
			val.EndTicks = 0L;
			val.TotalTicks = 0L;
		}
	}
}
