/// <summary>
/// Has no fields and only an empty public constructor.
/// </summary>
internal sealed class ReservedMarker
{
	public ReservedMarker()
	{
	}
}
