/*
 * A deadline timer: Restart sets the deadline to the current UTC time plus the given milliseconds,
 * and IsExpired compares the current ticks against it.
 */
using System;

internal sealed class ExpiryTimer
{
	int time;
	long stick;
	
	public ExpiryTimer (int t)
	{
		time = t;
		Restart ();
	}
	
	public bool IsExpired ()
	{
		long now = DateTime.UtcNow.Ticks;
		return now >= stick;
	}
	
	public void Restart ()
	{
		DateTime now = DateTime.UtcNow;
		// ticks = 100 ns
		stick = now.AddMilliseconds (time).Ticks;
	}
}
