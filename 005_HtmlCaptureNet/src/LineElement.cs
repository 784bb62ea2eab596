/*
 * Holds a straight line as four length coordinates and rebuilds its drawing path from them. Values
 * arrive either through the setters, which raise OnValueChanged only when the new value differs as
 * a float, or as attribute text, where ApplyAttribute maps codes 80 to 83 onto start x, start y,
 * end x and end y. ResetState turns the current coordinates into a single path segment.
 */
using Syteren.HtmlCaptureNet;

internal sealed class LineElement : CaptureComponent
{
  private LengthValue2 startX;
  private LengthValue2 startY;
  private LengthValue2 endX;
  private LengthValue2 endY;
  public LineElement()
  {
  }

  public override ShapeKind2 GetKind()
  {
    return ShapeKind2.Line;
  }

  public LengthValue2 GetStartX()
  {
    return this.startX;
  }

  public void SetStartX(LengthValue2 value)
  {
    // Both sides are compared after conversion to float. Setting startX to 5 when it already
    // converts to 5 keeps the old value and sends no change notice, and the other three setters
    // follow the same rule.
    float newValue = (float)value;
    if (newValue != (float)this.startX)
    {
      this.startX = value;
      this.OnValueChanged();
    }

    return;
  }

  public LengthValue2 GetStartY()
  {
    return this.startY;
  }

  public void SetStartY(LengthValue2 value)
  {
    float newValue = (float)value;
    if (newValue != (float)this.startY)
    {
      this.startY = value;
      this.OnValueChanged();
    }

    return;
  }

  public LengthValue2 GetEndX()
  {
    return this.endX;
  }

  public void SetEndX(LengthValue2 value)
  {
    float newValue = (float)value;
    if (newValue != (float)this.endX)
    {
      this.endX = value;
      this.OnValueChanged();
    }

    return;
  }

  public LengthValue2 GetEndY()
  {
    return this.endY;
  }

  public void SetEndY(LengthValue2 value)
  {
    float newValue = (float)value;
    if (newValue != (float)this.endY)
    {
      this.endY = value;
      this.OnValueChanged();
    }

    return;
  }

  protected override void ResetState()
  {
    // Resetting first means the path holds exactly one segment, from (startX, startY) to (endX,
    // endY), instead of gaining a new line on each reset.
    this.path.Reset();
    System.Drawing.Drawing2D.GraphicsPath linePath = this.path;
    linePath.AddLine((float)this.startX, (float)this.startY, (float)this.endX, (float)this.endY);
    return;
  }

  protected override void LoadChildNodes(System.Xml.XmlNode node)
  {
    this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508994612)]);
    this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508994569)]);
    this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508994562)]);
    this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508994591)]);
    // Navigation happens after the four coordinate attributes are loaded and before the base class
    // reads the remaining children.
    this.NavigateTo(StringTable.ResolveString(-1508995025));
    base.LoadChildNodes(node);
    return;
  }

  protected override void ApplyAttribute(int code, string value)
  {
    switch (code)
    {
      case 80:
      {
        string text = value;
        // When the text does not parse, the coordinate falls back to 0 rather than keeping its
        // previous value. Codes 81 to 83 do the same for their fields.
        if (!TextParsers.TryParsePenSpec(text, ref this.startX))
        {
          this.startX = (LengthValue2)0f;
        }

        return;
      }

      case 81:
      {
        if (!TextParsers.TryParsePenSpec(value, ref this.startY))
        {
          this.startY = (LengthValue2)0f;
        }

        return;
      }

      case 82:
      {
        if (!TextParsers.TryParsePenSpec(value, ref this.endX))
        {
          this.endX = (LengthValue2)0f;
        }

        return;
      }

      case 83:
      {
        if (!TextParsers.TryParsePenSpec(value, ref this.endY))
        {
          this.endY = (LengthValue2)0f;
        }

        return;
      }
    }

    // Only codes outside 80 to 83 reach the base class, since each of those cases returns.
    base.ApplyAttribute(code, value);
    return;
  }
}
