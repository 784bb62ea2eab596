/*
 * Base for shapes with their own affine transform. Translate, MoveTo, Rotate, ScaleFrom and Shear
 * change localTransform and mark the cache stale. GetTransform then rebuilds it lazily, appending
 * the transform of Previous when that node is also a TransformableShape. XML loading reads three
 * attributes and the serializer's data before the base loader runs.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Xml;

internal abstract class TransformableShape : DocumentNode
{
	protected TransformableShape()
	{
	}

	private bool transformValid;

	public abstract RectangleF GetBounds();

	public PointF GetCenter()
	{
		RectangleF bounds = GetBounds();
		return new PointF(bounds.X + bounds.Width / 2f, bounds.Y + bounds.Height / 2f);
	}

	private Matrix localTransform = new Matrix();

	private Matrix cachedTransform = new Matrix();

	public Matrix GetTransform()
	{
		// Local comes first and the parent's is appended, so points move by their own transform
		// and then by the parent's.
		if (!transformValid)
		{
			cachedTransform.Reset();
			cachedTransform.Multiply(localTransform);
			TransformableShape parent = Previous as TransformableShape;
			if (parent != null)
			{
				cachedTransform.Multiply(parent.GetTransform(), MatrixOrder.Append);
			}
			transformValid = true;
		}
		return cachedTransform;
	}

	protected ElementStyleInfo serializer;

	public ElementStyleInfo GetSerializer()
	{
		return serializer;
	}

	public void MoveTo(PointF target)
	{
		PointF center = GetCenter();
		// Bounds (10, 20, 40, 60) give centre (30, 50), so target (100, 100) translates by (70,
		// 50).
		Translate(target.X - center.X, target.Y - center.Y);
	}

	public void Translate(float dx, float dy)
	{
		// Owner is notified once while the old transform still applies and again after the change.
		Owner.InvalidateItem(this);
		localTransform.Translate(dx, dy, MatrixOrder.Append);
		transformValid = false;
		Owner.InvalidateItem(this);
	}

	public void Rotate(float angle, PointF center)
	{
		localTransform.RotateAt(angle, center);
		transformValid = false;
	}

	public void ScaleFrom(float scaleX, float scaleY, int handle)
	{
		Owner.InvalidateItem(this);
		RectangleF bounds = GetBounds();
		PointF center = GetCenter();
		PointF origin = default(PointF);
		// Handle 0 anchors at the centre; handles 1 to 8 run clockwise from the top-left corner
		// through the edge midpoints. Any other value leaves the anchor at (0, 0). The anchor is
		// shifted to the origin, scaled, and shifted back.
		switch (handle)
		{
		case 0:
			origin = center;
			break;
		case 1:
			origin.X = bounds.Left;
			origin.Y = bounds.Top;
			break;
		case 2:
			origin.X = center.X;
			origin.Y = bounds.Top;
			break;
		case 3:
			origin.X = bounds.Right;
			origin.Y = bounds.Top;
			break;
		case 4:
			origin.X = bounds.Right;
			origin.Y = center.Y;
			break;
		case 5:
			origin.X = bounds.Right;
			origin.Y = bounds.Bottom;
			break;
		case 6:
			origin.X = center.X;
			origin.Y = bounds.Bottom;
			break;
		case 7:
			origin.X = bounds.Left;
			origin.Y = bounds.Bottom;
			break;
		case 8:
			origin.X = bounds.Left;
			origin.Y = center.Y;
			break;
		}
		localTransform.Translate(-origin.X, -origin.Y, MatrixOrder.Append);
		localTransform.Scale(scaleX, scaleY, MatrixOrder.Append);
		localTransform.Translate(origin.X, origin.Y, MatrixOrder.Append);
		transformValid = false;
		Owner.InvalidateItem(this);
	}

	public void Shear(float shearX, float shearY)
	{
		localTransform.Shear(shearX, shearY);
		transformValid = false;
	}

	public abstract Region GetRegion();

	protected override void ClearNodes()
	{
		localTransform.Reset();
		transformValid = false;
		base.ClearNodes();
	}

	public abstract void Paint(PaintEventArgs e);

	protected override void LoadChildren(XmlNode node)
	{
		LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993674)]);
		LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993690)]);
		LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993770)]);
		serializer.Load(this, node);
		base.LoadChildren(node);
	}

	protected override void OnAttributeSet(int id, string value)
	{
		// Ids 12 and 160 stop here without reaching the base class. An id 31 value that fails to
		// parse resets the local transform to identity.
		if (id == 12)
		{
			return;
		}
		if (id == 31)
		{
			if (!InputParser.TryParseTransform(value, ref localTransform))
			{
				localTransform.Reset();
			}
			transformValid = false;
			return;
		}
		if (id == 160)
		{
			return;
		}
		base.OnAttributeSet(id, value);
	}
}
