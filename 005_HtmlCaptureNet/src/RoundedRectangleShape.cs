/*
 * Stores a position, a size and two corner radii as Measure values, and turns them into the
 * outline of a rounded rectangle. Values come either from the setters or from XML, where
 * LoadChildren reads six attributes and OnAttributeSet routes each one to a field by index.
 * UpdatePath converts the fields to pixels and rebuilds Path from empty, drawing four quarter arcs
 * joined by straight edges, or a plain rectangle when either radius is effectively zero.
 */
using System;
using System.Xml;

internal sealed class RoundedRectangleShape : PathShape2
{
private Measure x;
private Measure y;
private Measure width;
private Measure height;
private Measure leftRadius;
private Measure rightRadius;
public RoundedRectangleShape()
{
}
public Measure GetX()
{
return x;
}
public void SetX(Measure value)
{
// The comparison uses the float value, so assigning an equal measure neither replaces the field
// nor raises a change notification; the other setters follow the same rule.
if ((float)value == (float)x)
return;
x = value;
RaiseChanged();
}
public Measure GetY()
{
return y;
}
public void SetY(Measure value)
{
if ((float)value == (float)y)
return;
y = value;
RaiseChanged();
}
public Measure GetWidth()
{
return width;
}
public void SetWidth(Measure value)
{
if ((float)value == (float)width)
return;
width = value;
RaiseChanged();
}
public Measure GetHeight()
{
return height;
}
public void SetHeight(Measure value)
{
if ((float)value == (float)height)
return;
height = value;
RaiseChanged();
}
public Measure GetLeftRadius()
{
return leftRadius;
}
public void SetLeftRadius(Measure value)
{
if ((float)value == (float)leftRadius)
return;
leftRadius = value;
RaiseChanged();
}
public Measure GetRightRadius()
{
return rightRadius;
}
public void SetRightRadius(Measure value)
{
if ((float)value == (float)rightRadius)
return;
rightRadius = value;
RaiseChanged();
}
public override ShapeKind GetKind()
{
return ShapeKind.RoundedRectangle;
}
protected override void UpdatePath()
{
Path.Reset();
float horizontal;
// The horizontal radius prefers leftRadius and falls back to rightRadius, while the vertical one
// below prefers rightRadius; each is then clamped to half the matching side. Example: width 100,
// height 40, leftRadius 30 and no rightRadius give e = min(30, 50) = 30 and m = min(30, 20) = 20.
if (leftRadius.HasValue)
horizontal = leftRadius.PixelValue;
else if (rightRadius.HasValue)
horizontal = rightRadius.PixelValue;
else
horizontal = 0f;
float e = Math.Min(horizontal, width.PixelValue / 2f);
float vertical;
if (rightRadius.HasValue)
vertical = rightRadius.PixelValue;
else if (leftRadius.HasValue)
vertical = leftRadius.PixelValue;
else
vertical = 0f;
float m = Math.Min(vertical, height.PixelValue / 2f);
float v, halfHeight;
v = width.PixelValue / 2f;
halfHeight = height.PixelValue / 2f;
// A radius at or near zero in either direction draws a plain rectangle instead of degenerate arcs.
if (e > 1e-18 && m > 1e-18)
{
// Corners go clockwise from the top-left, and each arc sits in a 2e by 2m box; in the example
// above the vertical side lines are skipped because m equals half the height, so the arcs meet
// directly.
Path.AddArc(((float)x), ((float)y), (2f * e), (2f * m), 180f, 90f);
if (e < v)
Path.AddLine((((float)x) + e), ((float)y), ((((float)x) + ((float)width)) - e), ((float)y));
Path.AddArc((((((float)x) + ((float)width)) - (2f * e))), ((float)y), (2f * e), (2f * m), 270f, 90f);
if (m < halfHeight)
Path.AddLine((((float)x) + ((float)width)), (((float)y) + m), (((float)x) + ((float)width)), (((((float)y) + ((float)height)) - m)));
Path.AddArc((((((float)x) + ((float)width)) - (2f * e))), (((((float)y) + ((float)height)) - (2f * m))), (2f * e), (2f * m), 0f, 90f);
if (e < v)
Path.AddLine((((((float)x) + ((float)width)) - e)), (((float)y) + ((float)height)), (((float)x) + e), (((float)y) + ((float)height)));
Path.AddArc(((float)x), (((((float)y) + ((float)height)) - (2f * m))), (2f * e), (2f * m), 90f, 90f);
if (m < halfHeight)
Path.AddLine(((float)x), (((((float)y) + ((float)height)) - m)), ((float)x), (((float)y) + m));
}
else
{
Path.AddRectangle(new System.Drawing.RectangleF(((float)x), ((float)y), ((float)width), ((float)height)));
}
}
protected override void LoadChildren(System.Xml.XmlNode e)
{
LoadAttribute(e.Attributes[StringTable.ResolveString(-1508993276)]);
LoadAttribute(e.Attributes[StringTable.ResolveString(-1508993268)]);
LoadAttribute(e.Attributes[StringTable.ResolveString(-1508993228)]);
LoadAttribute(e.Attributes[StringTable.ResolveString(-1508993224)]);
LoadAttribute(e.Attributes[StringTable.ResolveString(-1508995057)]);
LoadAttribute(e.Attributes[StringTable.ResolveString(-1508995018)]);
base.LoadChildren(e);
}
protected override void OnAttributeSet(int e, string m)
{
switch (e)
{
case 43:
// A value that fails to parse resets the field to a zero measure instead of keeping the old value.
if (!InputParser.TryParsePaintValue(m, ref width))
width = ((Measure)(0f));
break;
case 44:
if (!InputParser.TryParsePaintValue(m, ref height))
height = ((Measure)(0f));
break;
case 72:
if (!InputParser.TryParsePaintValue(m, ref x))
x = ((Measure)(0f));
break;
case 73:
if (!InputParser.TryParsePaintValue(m, ref y))
y = ((Measure)(0f));
break;
case 75:
if (!InputParser.TryParsePaintValue(m, ref leftRadius))
leftRadius = ((Measure)(0f));
break;
case 76:
if (!InputParser.TryParsePaintValue(m, ref rightRadius))
rightRadius = ((Measure)(0f));
break;
default:
base.OnAttributeSet(e, m);
break;
}
}
}
