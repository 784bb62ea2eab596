/*
 * Circle shape described by three Measure values read from XML attributes: anchor and upper give
 * the x and y of the center, and lower gives the radius. Setters store a new value and raise a
 * change notification only when its float value differs. UpdatePath rebuilds the ellipse from the
 * current values.
 */
using System.Xml;

internal sealed class PinMarker : PathShape2
{
	private Measure anchor;

	private Measure upper;

	private Measure lower;

	public override ShapeKind GetKind()
	{
		return ShapeKind.Circle;
	}

	public Measure GetAnchor()
	{
		return anchor;
	}

	public void SetAnchor(Measure e)
	{
		// The comparison uses the float conversion, so a Measure with the same float value but
		// other differing fields does not replace the stored one.
		if ((float)e == (float)anchor)
		{
			return;
		}
		anchor = e;
		RaiseChanged();
	}

	public Measure GetUpper()
	{
		return upper;
	}

	public void SetUpper(Measure e)
	{
		if ((float)e == (float)upper)
		{
			return;
		}
		upper = e;
		RaiseChanged();
	}

	public Measure GetLower()
	{
		return lower;
	}

	public void SetLower(Measure e)
	{
		if ((float)e == (float)lower)
		{
			return;
		}
		lower = e;
		RaiseChanged();
	}

	protected override void UpdatePath()
	{
		Path.Reset();
		// Example: anchor 50, upper 30 and lower 10 give the bounding box (40, 20, 20, 20).
		Path.AddEllipse((float)anchor - (float)lower, (float)upper - (float)lower, 2f * (float)lower, 2f * (float)lower);
	}

	protected override void LoadChildren(XmlNode e)
	{
		LoadAttribute(e.Attributes[StringTable.ResolveString(-1508993196)]);
		LoadAttribute(e.Attributes[StringTable.ResolveString(-1508993185)]);
		LoadAttribute(e.Attributes[StringTable.ResolveString(-1508993210)]);
		base.LoadChildren(e);
	}

	protected override void OnAttributeSet(int n, string v)
	{
		switch (n)
		{
		default:
			base.OnAttributeSet(n, v);
			break;
		case 78:
			// Codes 78, 79 and 77 fill anchor, upper and lower. A value that fails to parse resets
			// its field to a zero Measure instead of keeping the old value. These direct
			// assignments do not call RaiseChanged.
			if (!InputParser.TryParsePaintValue(v, ref anchor))
			{
				anchor = new Measure(false, Alignment2.None, 0f, 0f);
			}
			break;
		case 79:
			if (!InputParser.TryParsePaintValue(v, ref upper))
			{
				upper = new Measure(false, Alignment2.None, 0f, 0f);
			}
			break;
		case 77:
			if (!InputParser.TryParsePaintValue(v, ref lower))
			{
				lower = new Measure(false, Alignment2.None, 0f, 0f);
			}
			break;
		}
	}
}
