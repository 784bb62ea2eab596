/*
 * Represents an ellipse element whose center and radii are CssLength values. The values come
 * either from attributes read while loading or from the setters, which raise a change notification
 * only when the float value actually differs. Once loading finishes, OnLoaded rebuilds the clip
 * path from the ellipse's bounding rectangle and captures the image that GetImage returns.
 */
#pragma warning disable 1591

using Syteren.HtmlCaptureNet;
using System.Drawing;

internal sealed class ControlHandle : ElementLoader
{
	private System.Drawing.Bitmap image;

	private CssLength centerX;
	private CssLength centerY;
	private CssLength radiusX;
	private CssLength radiusY;
	public ControlHandle()
	{
	}

	public override ElementKind2 GetNodeKind() {
		return ElementKind2.Ellipse;
	}

	public System.Drawing.Bitmap GetImage() {
		return image;
	}

	public CssLength GetCenterX() {
		return centerX;
	}

	public void SetCenterX(CssLength value) {
		// Compares the float conversions, so assigning a value that converts to the same float
		// keeps the old instance and raises no change.
		if ((float)centerX != (float)value) {
			centerX = value;
			RaiseChanged();
		}
	}

	public CssLength GetCenterY() {
		return centerY;
	}

	public void SetCenterY(CssLength value) {
		if ((float)centerY != (float)value) {
			centerY = value;
			RaiseChanged();
		}
	}

	public CssLength GetRadiusX() {
		return radiusX;
	}

	public void SetRadiusX(CssLength value) {
		if ((float)radiusX != (float)value) {
			radiusX = value;
			RaiseChanged();
		}
	}

	public CssLength GetRadiusY() {
		return radiusY;
	}

	public void SetRadiusY(CssLength value) {
		if ((float)radiusY != (float)value) {
			radiusY = value;
			RaiseChanged();
		}
	}

	protected override void OnLoaded() {
		clipPath.Reset();
		// The ellipse's bounding box is derived from center and radii; for example, center (50,40)
		// with radii (20,10) gives a rectangle at (30,30) of size 40×20.
		clipPath.AddEllipse((float)centerX - (float)radiusX, (float)centerY - (float)radiusY, 2 * (float)radiusX, 2 * (float)radiusY);
		// Captured after the clip path is rebuilt, so the image reflects the current geometry.
		image = CaptureImage();
	}

	protected override void LoadChildren(System.Xml.XmlNode node) {
		// Reads the four geometry attributes first; each one is routed through ApplyAttribute by
		// its id before the inner XML and base children load.
		ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993196)]);
		ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993185)]);
		ReadAttribute(node.Attributes[StringTable.ResolveString(-1508995057)]);
		ReadAttribute(node.Attributes[StringTable.ResolveString(-1508995018)]);
		// The element's inner XML is passed on as HTML content.
		LoadHtml(node.InnerXml);
		base.LoadChildren(node);
	}

	private void Navigate(string url) {
		NavigateTo(url);
	}

	protected override void ApplyAttribute(int id, string value) {
		switch (id)
		{
			// Ids 78, 79, 75 and 76 feed centerX, centerY, radiusX and radiusY, in that order.
			case 78:
				if (ValueParser.TryParseNoValue(value, ref centerX))
				{
					break;
				}

				// If parsing fails, the field falls back to a new CssLength(false, Anchoring.None,
				// 0, 0) rather than keeping its previous value.
				centerX = new CssLength(false, Anchoring.None, 0, 0);
				break;

			case 79:
				if (ValueParser.TryParseNoValue(value, ref centerY))
				{
					break;
				}

				centerY = new CssLength(false, Anchoring.None, 0, 0);
				break;

			case 75:
				if (ValueParser.TryParseNoValue(value, ref radiusX))
				{
					break;
				}

				radiusX = new CssLength(false, Anchoring.None, 0, 0);
				break;

			case 76:
				if (ValueParser.TryParseNoValue(value, ref radiusY))
				{
					break;
				}

				radiusY = new CssLength(false, Anchoring.None, 0, 0);
				break;

			// Every other id goes to the base class unchanged.
			default:
				base.ApplyAttribute(id, value);
				break;
		}
	}
}
