/// <summary>
/// Stands in for the library's hidden string table. The encrypted data that ResolveString reads is
/// not in the repository, so nothing is decoded: each id gives back an opaque marker that only
/// names the id ("#" followed by the number), the same marker every time and a different one for
/// each id. Messages, registry names, class ids and lookup names that come from the table are
/// therefore such markers, and a class id built from one is not a GUID.
/// </summary>
internal static class StringTable
{
	public static string ResolveString(int id)
	{
		return "#" + id.ToString(System.Globalization.CultureInfo.InvariantCulture);
	}
}
