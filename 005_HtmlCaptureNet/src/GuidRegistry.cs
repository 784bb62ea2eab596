/*
 * Holds twenty-two public static GUIDs. Each is built during type initialization from the string
 * that StringTable.ResolveString returns for a fixed integer key, and callers read the fields
 * directly.
 */
using System;

internal sealed class GuidRegistry
{
	/// <summary>
	/// The Guid constructor throws FormatException if a resolved string is not in a GUID format.
	/// Inside a static initializer that surfaces as TypeInitializationException on first use of the
	/// class, and every later access fails the same way.
	/// </summary>
	public static Guid ClassGuid01 = new Guid(StringTable.ResolveString(-1508997483));

	/// <summary>
	/// These fields are not readonly, so any code with access can replace a value. Because the
	/// storage is static, every reader then sees the new value.
	/// </summary>
	public static Guid ClassGuid02 = new Guid(StringTable.ResolveString(-1508997442));

	public static Guid ClassGuid03 = new Guid(StringTable.ResolveString(-1508997565));

	public static Guid ClassGuid04 = new Guid(StringTable.ResolveString(-1508997612));

	public static Guid ClassGuid05 = new Guid(StringTable.ResolveString(-1508997575));

	public static Guid ClassGuid06 = new Guid(StringTable.ResolveString(-1508997182));

	public static Guid ClassGuid07 = new Guid(StringTable.ResolveString(-1508997225));

	public static Guid ClassGuid08 = new Guid(StringTable.ResolveString(-1508997192));

	public static Guid ClassGuid09 = new Guid(StringTable.ResolveString(-1508997299));

	public static Guid ClassGuid10 = new Guid(StringTable.ResolveString(-1508997354));

	public static Guid ClassGuid11 = new Guid(StringTable.ResolveString(-1508997317));

	public static Guid ClassGuid12 = new Guid(StringTable.ResolveString(-1508998964));

	public static Guid ClassGuid13 = new Guid(StringTable.ResolveString(-1508999021));

	public static Guid ClassGuid14 = new Guid(StringTable.ResolveString(-1508999004));

	public static Guid ClassGuid15 = new Guid(StringTable.ResolveString(-1508999095));

	public static Guid ClassGuid16 = new Guid(StringTable.ResolveString(-1508999150));

	public static Guid ClassGuid17 = new Guid(StringTable.ResolveString(-1508999129));

	public static Guid ClassGuid18 = new Guid(StringTable.ResolveString(-1508998712));

	public static Guid ClassGuid19 = new Guid(StringTable.ResolveString(-1508998755));

	public static Guid ClassGuid20 = new Guid(StringTable.ResolveString(-1508998746));

	public static Guid ClassGuid21 = new Guid(StringTable.ResolveString(-1508998837));

	public static Guid ClassGuid22 = new Guid(StringTable.ResolveString(-1508998884));
}
