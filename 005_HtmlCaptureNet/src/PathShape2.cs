/*
 * Base for shapes drawn from a GraphicsPath: subclasses rebuild Path in UpdatePath, which runs
 * after child nodes load and before each change notification. Painting, bounds and regions all
 * apply GetTransform to that same path. Painting fills with the serializer's fill color and
 * outlines with its stroke color and width.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Xml;

internal abstract class PathShape2 : TransformableShape
{
	protected GraphicsPath Path = new GraphicsPath();

	protected PathShape2()
	{
	}

	public GraphicsPath GetPath()
	{
		return Path;
	}

	public override void Paint(PaintEventArgs e)
	{
		Graphics graphics = e.Graphics;
		graphics.Transform = GetTransform();
		SolidBrush brush = new SolidBrush(serializer.Fill.Color);
		e.Graphics.FillPath(brush, Path);
		Pen pen = new Pen(serializer.Stroke.Color, (float)serializer.StrokeWidth);
		e.Graphics.DrawPath(pen, Path);
	}

	protected virtual void UpdatePath()
	{
	}

	protected override void LoadChildren(XmlNode node)
	{
		base.LoadChildren(node);
		UpdatePath();
	}

	protected override void ClearNodes()
	{
		if (Path != null)
		{
			Path.Dispose();
			Path = null;
		}
		base.ClearNodes();
	}

	protected override void RaiseChanged()
	{
		UpdatePath();
		base.RaiseChanged();
	}

	public override RectangleF GetBounds()
	{
		return Path.GetBounds(GetTransform());
	}

	public override Region GetRegion()
	{
		// Work on a clone so the stored Path keeps its untransformed coordinates; transforming it
		// in place would apply the transform again on every later call.
		GraphicsPath transformed = (GraphicsPath)Path.Clone();
		transformed.Transform(GetTransform());
		return new Region(transformed);
	}
}
