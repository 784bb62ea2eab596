/*
 * Config element whose only behavior is to report ElementKind.Curve as its kind.
 */
using System.Drawing.Imaging;
using Syteren.HtmlCaptureNet;

internal sealed class CurveElement: ConfigElement {
	public CurveElement(): base()
	{
	}
	public override ElementKind GetElementKind()
	{
		return ElementKind.Curve;
	}
}
