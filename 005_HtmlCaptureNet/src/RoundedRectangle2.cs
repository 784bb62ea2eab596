/*
 * Holds a rectangle's position, size and corner radii as CSS lengths and turns them into a clip
 * path of arcs and straight edges. Loading runs first: LoadChildren feeds six element attributes
 * to ReadAttribute, and ApplyAttribute parses each one into its field. OnLoaded then rebuilds
 * clipPath from those fields. The setters are the other way in, and each raises a change only when
 * the new value differs.
 */
using System;
using System.Xml;
using System.Drawing;

internal sealed class RoundedRectangle2 : ElementLoader
{
	CssLength m_x;
	CssLength m_y;
	CssLength m_cx;
	CssLength m_cy;
	CssLength m_rx;
	CssLength m_ry;
	
	public RoundedRectangle2()
	{
	}
	public CssLength GetLeft()
	{
		return m_x;
	}
	public void SetLeft(CssLength value)
	{
		// Values are compared by their float conversion. A value that converts to the current
		// float is not stored and raises no change, and the other setters follow the same rule.
		if ((float)value != (float)m_x)
		{
			m_x = value;
			RaiseChanged(); 
		}
	}
	public CssLength GetTop()
	{
		return m_y;
	}
	public void SetTop(CssLength value)
	{
		if ((float)value != (float)m_y)
		{
			m_y = value;
			RaiseChanged(); 
		}
	}
	public CssLength GetWidth()
	{
		return m_cx;
	}
	public void SetWidth(CssLength value)
	{
		if ((float)value != (float)m_cx)
		{
			m_cx = value;
			RaiseChanged(); 
		}
	}
	public CssLength GetHeight()
	{
		return m_cy;
	}
	public void SetHeight(CssLength value)
	{
		if ((float)value != (float)m_cy)
		{
			m_cy = value;
			RaiseChanged(); 
		}
	}
	public CssLength GetCornerRadiusX()
	{
		return m_rx;
	}
	public void SetCornerRadiusX(CssLength value)
	{
		if ((float)value != (float)m_rx)
		{
			m_rx = value;
			RaiseChanged(); 
		}
	}
	public CssLength GetCornerRadiusY()
	{
		return m_ry;
	}
	public void SetCornerRadiusY(CssLength value)
	{
		if ((float)value != (float)m_ry)
		{
			m_ry = value;
			RaiseChanged(); 
		}
	}
	public override ElementKind2 GetNodeKind() 
	{
		return ElementKind2.Rectangle;
	}
	protected override void OnLoaded()
	{
		clipPath.Reset();
		// A missing horizontal radius falls back to the vertical one, then to zero, and is capped
		// at half the width. For example, width 100, height 40, rx 30 and ry unset give rx =
		// min(30, 50) = 30 and ry = min(30, 20) = 20.
		float rx = Math.Min(m_rx.HasValue ? m_rx.Pixels : (m_ry.HasValue ? m_ry.Pixels : 0f), m_cx.Pixels / 2f);
		float ry = Math.Min(m_ry.HasValue ? m_ry.Pixels : (m_rx.HasValue ? m_rx.Pixels : 0f), m_cy.Pixels / 2f);
		float radiusDoubleX = m_cx.Pixels / 2f;
		float radiusDoubleY = m_cy.Pixels / 2f;
		// If either radius is at or near zero, the shape is a plain rectangle. Otherwise the
		// outline runs clockwise from the top-left arc, and each straight edge is skipped when its
		// radius already reaches half that side, since the two arcs then meet.
		if (rx > 1E-18 && ry > 1E-18)
		{
			clipPath.AddArc((float)m_x, (float)m_y, 2f * rx, 2f * ry, 180f, 90f);
			if (rx < radiusDoubleX)
				clipPath.AddLine((float)m_x + rx, (float)m_y, (float)m_x + (float)m_cx - rx, (float)m_y);
			clipPath.AddArc((float)m_x + (float)m_cx - 2f * rx, (float)m_y, 2f * rx, 2f * ry, 270f, 90f);
			if (ry < radiusDoubleY)
				clipPath.AddLine((float)m_x + (float)m_cx, (float)m_y + ry, (float)m_x + (float)m_cx, (float)m_y + (float)m_cy - ry);
			clipPath.AddArc((float)m_x + (float)m_cx - 2f * rx, (float)m_y + (float)m_cy - 2f * ry, 2f * rx, 2f * ry, 0f, 90f);
			if (rx < radiusDoubleX)
				clipPath.AddLine((float)m_x + (float)m_cx - rx, (float)m_y + (float)m_cy, (float)m_x + rx, (float)m_y + (float)m_cy);
			clipPath.AddArc((float)m_x, (float)m_y + (float)m_cy - 2f * ry, 2f * rx, 2f * ry, 90f, 90f);
			if (ry < radiusDoubleY)
				clipPath.AddLine((float)m_x, (float)m_y + (float)m_cy - ry, (float)m_x, (float)m_y + ry);
		}
		else
			clipPath.AddRectangle(new RectangleF((float)m_x, (float)m_y, (float)m_cx, (float)m_cy));
	}
	protected override void LoadChildren(XmlNode e)
	{
		ReadAttribute(e.Attributes[StringTable.ResolveString(-1508993276)]);
		ReadAttribute(e.Attributes[StringTable.ResolveString(-1508993268)]);
		ReadAttribute(e.Attributes[StringTable.ResolveString(-1508993228)]);
		ReadAttribute(e.Attributes[StringTable.ResolveString(-1508993224)]);
		ReadAttribute(e.Attributes[StringTable.ResolveString(-1508995057)]);
		ReadAttribute(e.Attributes[StringTable.ResolveString(-1508995018)]);
		base.LoadChildren(e);
	}
	protected override void ApplyAttribute(int i, string v)
	{
		switch (i)
		{
		case 43:
			// A value that fails to parse sets the width to zero instead of keeping the previous
			// value, and the other cases do the same for their own fields.
			if (!ValueParser.TryParseNoValue(v, ref m_cx))
				m_cx = (CssLength)0f;
			break;
		case 44:
			if (!ValueParser.TryParseNoValue(v, ref m_cy))
				m_cy = (CssLength)0f;
			break;
		case 72:
			if (!ValueParser.TryParseNoValue(v, ref m_x))
				m_x = (CssLength)0f;
			break;
		case 73:
			if (!ValueParser.TryParseNoValue(v, ref m_y))
				m_y = (CssLength)0f;
			break;
		case 75:
			if (!ValueParser.TryParseNoValue(v, ref m_rx))
				m_rx = (CssLength)0f;
			break;
		case 76:
			if (!ValueParser.TryParseNoValue(v, ref m_ry))
				m_ry = (CssLength)0f;
			break;
		default:
			base.ApplyAttribute(i, v);
			break;
		}
	}
}
