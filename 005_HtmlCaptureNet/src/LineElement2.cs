/*
 * Line shape holding start and end coordinates as LengthValue. ReadChildren reads four coordinate
 * attributes, and SetCodedValue routes their codes 80 to 83 into the matching fields. OnLoaded
 * turns the four values into a single segment in path. Each setter stores a value and raises a
 * change only when the float differs.
 */
using System.Xml;
using Syteren.HtmlCaptureNet;

internal sealed class LineElement2: ElementBase {
	private LengthValue startX;
	private LengthValue startY;
	private LengthValue endX;
	private LengthValue endY;

	public LineElement2(): base()
	{
	}
	public override ElementKind GetElementKind()
	{
		return ElementKind.Line;
	}
	public LengthValue GetStartX()
	{
		return startX;
	}
	public void SetStartX(LengthValue x1)
	{
		// The comparison goes through the float conversion, so a new value equal as a float to the
		// stored one is ignored and raises no change; the other setters behave the same way.
		if ((float)x1 == (float)startX)
			return;
		startX = x1;
		RaiseChanged();
	}
	public LengthValue GetStartY()
	{
		return startY;
	}
	public void SetStartY(LengthValue x1)
	{
		if ((float)x1 == (float)startY)
			return;
		startY = x1;
		RaiseChanged();
	}
	public LengthValue GetEndX()
	{
		return endX;
	}
	public void SetEndX(LengthValue x1)
	{
		if ((float)x1 == (float)endX)
			return;
		endX = x1;
		RaiseChanged();
	}
	public LengthValue GetEndY()
	{
		return endY;
	}
	public void SetEndY(LengthValue x1)
	{
		if ((float)x1 == (float)endY)
			return;
		endY = x1;
		RaiseChanged();
	}
	protected override void OnLoaded()
	{
		// Resetting first keeps the path at exactly one segment, however often this method runs.
		path.Reset();
		path.AddLine((float)startX, (float)startY, (float)endX, (float)endY);
		return;
	}
	protected override void ReadChildren(XmlNode value)
	{
		// These four keys are the ones the catalog registers next to the numbers 80 to 83, the
		// codes handled in SetCodedValue.
		ReadAttribute(value.Attributes[StringTable.ResolveString(-1508994612)]);
		ReadAttribute(value.Attributes[StringTable.ResolveString(-1508994569)]);
		ReadAttribute(value.Attributes[StringTable.ResolveString(-1508994562)]);
		ReadAttribute(value.Attributes[StringTable.ResolveString(-1508994591)]);
		NavigateTo(StringTable.ResolveString(-1508995025));
		base.ReadChildren(value);
	}
	protected override void SetCodedValue(int x1, string x2)
	{
		int x;
		x = x1;
		switch (x)
		{
		default:
			base.SetCodedValue(x1, x2);
			break;
		case 80:
			// A value that fails to parse sets the coordinate to 0 instead of keeping the old one;
			// the other three cases do the same.
			if (!(Parsers.TryParsePaint(x2, ref startX)))
			{
				startX = (LengthValue)0f;
			}
			break;
		case 81:
			if (!(Parsers.TryParsePaint(x2, ref startY)))
			{
				startY = (LengthValue)0f;
			}
			break;
		case 82:
			if (!(Parsers.TryParsePaint(x2, ref endX)))
			{
				endX = (LengthValue)0f;
			}
			break;
		case 83:
			if (!(Parsers.TryParsePaint(x2, ref endY)))
			{
				endY = (LengthValue)0f;
			}
			break;
		}
	}
}
