using System.Xml;
using Syteren.HtmlCaptureNet;

// Closed path built from a point list
internal sealed class PathElement : HtmlCaptureBrowser2
{
	#region Private declarations

	// Point list of the path.
	private string points;

	#endregion

	#region Constructor

	// Constructor
	public PathElement()
		: base()
	{
	}

	#endregion

	#region Captor 

	protected override void OnBeforeCapture()
	{
		// The path is rebuilt before every capture, so points from an earlier capture never
		// accumulate.
		base.pagePath.Reset();
		AttributeParser2.TryParsePoints(points, base.pagePath);
		// Closing the figure joins the last point back to the first.
		base.pagePath.CloseFigure();

		base.OnBeforeCapture();
	}

	protected override void LoadChildren(XmlNode node)
	{
		LoadAttribute(node.Attributes[StringTable.ResolveString(-1508994672)]);

		base.LoadChildren(node);
	}

	/// <summary>
	/// Apply the specified type and value.
	/// </summary>
	/// <param name="type"></param>
	/// <param name="value"></param>
	protected override void ApplyValue(int type, string value)
	{
		switch (type)
		{
		// point list
		case 84:
			// Kept as raw text and parsed only in OnBeforeCapture.
			points = value;
			break;
		default:
			base.ApplyValue(type, value);
			break;
		}
	}

	public override ElementKind3 GetKind()
	{
		return ElementKind3.Polygon;
	}

	#endregion
}
