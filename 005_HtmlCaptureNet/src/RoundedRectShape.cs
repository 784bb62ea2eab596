/*
 * Builds the outline of a rectangle, with optionally rounded corners, from six Measurement fields.
 * LoadChildren reads six attributes, and ApplyAttributeId routes them by key to width, height,
 * left, top and the two corner radii, storing 0 when a value fails to parse. The setters compare
 * the old and new values as float and call RaiseChanged only when the value actually changes.
 * OnLoaded rebuilds outlinePath from the current field values.
 */
using System;
using System.Drawing;
using System.Xml;

internal sealed class RoundedRectShape : HtmlCaptureBrowser
{
	private Measurement left;
	private Measurement top;
	private Measurement width;
	private Measurement height;
	private Measurement cornerRadiusX;
	private Measurement cornerRadiusY;
	public RoundedRectShape()
	{
	}
	public Measurement GetLeft()
	{
		return this.left;
	}
	public void SetLeft(Measurement value)
	{
		if ((float)value == (float)this.left)
		{
			return;
		}
		this.left = value;
		this.RaiseChanged();
	}
	public Measurement GetTop()
	{
		return this.top;
	}
	public void SetTop(Measurement value)
	{
		if ((float)value == (float)this.top)
		{
			return;
		}
		this.top = value;
		this.RaiseChanged();
	}
	public Measurement GetWidth()
	{
		return this.width;
	}
	public void SetWidth(Measurement value)
	{
		if ((float)value == (float)this.width)
		{
			return;
		}
		this.width = value;
		this.RaiseChanged();
	}
	public Measurement GetHeight()
	{
		return this.height;
	}
	public void SetHeight(Measurement value)
	{
		if ((float)value == (float)this.height)
		{
			return;
		}
		this.height = value;
		this.RaiseChanged();
	}
	public Measurement GetCornerRadiusX()
	{
		return this.cornerRadiusX;
	}
	public void SetCornerRadiusX(Measurement value)
	{
		if ((float)value == (float)this.cornerRadiusX)
		{
			return;
		}
		this.cornerRadiusX = value;
		this.RaiseChanged();
	}
	public Measurement GetCornerRadiusY()
	{
		return this.cornerRadiusY;
	}
	public void SetCornerRadiusY(Measurement value)
	{
		if ((float)value == (float)this.cornerRadiusY)
		{
			return;
		}
		this.cornerRadiusY = value;
		this.RaiseChanged();
	}
	public override NodeKind GetKind()
	{
		return NodeKind.Rect;
	}
	protected override void OnLoaded()
	{
		this.outlinePath.Reset();
		float radiusX;
		// A missing radius takes the value of the other one, and then each radius is capped at
		// half its side. Example: width 100, height 40, and only the X radius set to 30 give
		// radiusX = min(30, 50) = 30, while radiusY falls back to 30 and is capped to min(30, 20)
		// = 20.
		if (this.cornerRadiusX.HasValue)
		{
			radiusX = this.cornerRadiusX.Value;
		}
		else if (this.cornerRadiusY.HasValue)
		{
			radiusX = this.cornerRadiusY.Value;
		}
		else
		{
			radiusX = 0f;
		}
		radiusX = Math.Min(radiusX, this.width.Value / 2f);
		float radiusY;
		if (this.cornerRadiusY.HasValue)
		{
			radiusY = this.cornerRadiusY.Value;
		}
		else if (this.cornerRadiusX.HasValue)
		{
			radiusY = this.cornerRadiusX.Value;
		}
		else
		{
			radiusY = 0f;
		}
		radiusY = Math.Min(radiusY, this.height.Value / 2f);
		// halfWidth and halfHeight decide below whether straight edges are drawn between the
		// corner arcs. A radius that equals half its side makes the arcs meet, so in the example
		// above the vertical edges are skipped.
		float halfWidth = this.width.Value / 2f;
		float halfHeight = this.height.Value / 2f;
		float x = (float)this.left;
		float y = (float)this.top;
		float w = (float)this.width;
		float h = (float)this.height;
		// If either radius is at or below 1e-18, the corners are square and a plain rectangle is
		// added, so a zero radius on either axis removes the rounding on both axes.
		if (radiusX > 1E-18 && radiusY > 1E-18)
		{
			// Corners are traced clockwise, starting at top-left. The arcs start at 180, 270, 0
			// and 90 degrees, and each sweeps 90 degrees inside a 2*radiusX by 2*radiusY box
			// placed at its corner.
			this.outlinePath.AddArc(x, y, 2f * radiusX, 2f * radiusY, 180f, 90f);
			if (radiusX < halfWidth)
			{
				this.outlinePath.AddLine(x + radiusX, y, x + w - radiusX, y);
			}
			this.outlinePath.AddArc(x + w - 2f * radiusX, y, 2f * radiusX, 2f * radiusY, 270f, 90f);
			if (radiusY < halfHeight)
			{
				this.outlinePath.AddLine(x + w, y + radiusY, x + w, y + h - radiusY);
			}
			this.outlinePath.AddArc(x + w - 2f * radiusX, y + h - 2f * radiusY, 2f * radiusX, 2f * radiusY, 0f, 90f);
			if (radiusX < halfWidth)
			{
				this.outlinePath.AddLine(x + w - radiusX, y + h, x + radiusX, y + h);
			}
			this.outlinePath.AddArc(x, y + h - 2f * radiusY, 2f * radiusX, 2f * radiusY, 90f, 90f);
			if (radiusY < halfHeight)
			{
				this.outlinePath.AddLine(x, y + h - radiusY, x, y + radiusY);
			}
		}
		else
		{
			this.outlinePath.AddRectangle(new RectangleF(x, y, w, h));
		}
	}
	protected override void LoadChildren(XmlNode oNode)
	{
		this.LoadAttribute(oNode.Attributes[StringTable.ResolveString(-1508993276)]);
		this.LoadAttribute(oNode.Attributes[StringTable.ResolveString(-1508993268)]);
		this.LoadAttribute(oNode.Attributes[StringTable.ResolveString(-1508993228)]);
		this.LoadAttribute(oNode.Attributes[StringTable.ResolveString(-1508993224)]);
		this.LoadAttribute(oNode.Attributes[StringTable.ResolveString(-1508995057)]);
		this.LoadAttribute(oNode.Attributes[StringTable.ResolveString(-1508995018)]);
		base.LoadChildren(oNode);
	}
	protected override void ApplyAttributeId(int key, string value)
	{
		switch (key)
		{
		case 43:
			if (!AttributeParser.TryParseStroke(value, ref this.width))
			{
				this.width = (Measurement)0f;
			}
			break;
		case 44:
			if (!AttributeParser.TryParseStroke(value, ref this.height))
			{
				this.height = (Measurement)0f;
			}
			break;
		case 72:
			if (!AttributeParser.TryParseStroke(value, ref this.left))
			{
				this.left = (Measurement)0f;
			}
			break;
		case 73:
			if (!AttributeParser.TryParseStroke(value, ref this.top))
			{
				this.top = (Measurement)0f;
			}
			break;
		case 75:
			if (!AttributeParser.TryParseStroke(value, ref this.cornerRadiusX))
			{
				this.cornerRadiusX = (Measurement)0f;
			}
			break;
		case 76:
			if (!AttributeParser.TryParseStroke(value, ref this.cornerRadiusY))
			{
				this.cornerRadiusY = (Measurement)0f;
			}
			break;
		default:
			base.ApplyAttributeId(key, value);
			break;
		}
	}
}
