/*
 * Holds fill, stroke, outline, bounds, layout and four measures for a shape group. Each setter
 * raises a change only when the new value differs from the stored one. LoadChildren passes eight
 * named attributes to LoadAttribute before the base loads the rest. OnAttributeSet parses values
 * by numeric id and falls back to a default when a value doesn't parse.
 */
using System.Xml;

internal class StyledElement2 : ShapeGroup
{
  private Outline mOutline;
  private BuildVersion mFill;
  private BuildVersion mStroke;
  private BoundsValue mBounds;
  private Layout mLayout;
  private Measure mWidth;
  private Measure mHeight;
  private Measure mTop;
  private Measure mLeft;

  public StyledElement2()
  {
    // Fill and stroke start from the same resolved strings that OnAttributeSet uses as fallbacks,
    // so a failed parse restores these starting values.
    InputParser.TryParseColorValue(StringTable.ResolveString(-1508993202), ref mFill);
    InputParser.TryParseColorValue(StringTable.ResolveString(-1508993168), ref mStroke);
  }

  public Outline GetOutline()
  {
    return mOutline;
  }

  public void SetOutline(Outline value)
  {
    // Compared by reference, so an equal but distinct Outline still replaces the stored one and
    // raises a change.
    if (object.ReferenceEquals(value, mOutline))
      return;

    mOutline = value;
    RaiseChanged();
  }

  public BuildVersion GetFill()
  {
    return mFill;
  }

  public void SetFill(BuildVersion value)
  {
    if (value != mFill)
    {
      mFill = value;
      RaiseChanged();
    }
  }

  public BuildVersion GetStroke()
  {
    return mStroke;
  }

  public void SetStroke(BuildVersion value)
  {
    if (value != mStroke)
    {
      mStroke = value;
      RaiseChanged();
    }
  }

  public BoundsValue GetBounds2()
  {
    return mBounds;
  }

  public void SetBounds(BoundsValue value)
  {
    if (value.afv(mBounds))
      return;

    mBounds = value;
    RaiseChanged();
  }

  public Layout GetLayout()
  {
    return mLayout;
  }

  public void SetLayout(Layout value)
  {
    if (value.csg(mLayout))
      return;

    mLayout = value;
    RaiseChanged();
  }

  public Measure GetWidth()
  {
    return mWidth;
  }

  public void SetWidth(Measure value)
  {
    // Only the float conversions are compared, so any two measures with the same float value count
    // as equal. The same holds for the height, top and left setters.
    if ((float)value == (float)mWidth)
      return;

    mWidth = value;
    RaiseChanged();
  }

  public Measure GetHeight()
  {
    return mHeight;
  }

  public void SetHeight(Measure value)
  {
    if ((float)value == (float)mHeight)
      return;

    mHeight = value;
    RaiseChanged();
  }

  public Measure GetTop()
  {
    return mTop;
  }

  public void SetTop(Measure value)
  {
    if ((float)value == (float)mTop)
      return;

    mTop = value;
    RaiseChanged();
  }

  public Measure GetLeft()
  {
    return mLeft;
  }

  public void SetLeft(Measure value)
  {
    if ((float)value == (float)mLeft)
      return;

    mLeft = value;
    RaiseChanged();
  }

  public override ShapeKind GetKind()
  {
    return ShapeKind.StyledElement;
  }

  /// <summary>
  /// All eight attributes are applied, then serializer.djj runs, and only then does the base load
  /// the child nodes.
  /// </summary>
  protected override void LoadChildren(XmlNode node)
  {
    LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993158)]);
    LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993176)]);
    LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993276)]);
    LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993268)]);
    LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993228)]);
    LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993224)]);
    LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993233)]);
    LoadAttribute(node.Attributes[StringTable.ResolveString(-1508994851)]);
    serializer.djj();
    base.LoadChildren(node);
  }

  protected override void OnAttributeSet(int id, string value)
  {
    // Ids without a case here go to the base class.
    switch (id)
    {
      case 41:
        if (!InputParser.TryParseColorValue(value, ref mFill))
          InputParser.TryParseColorValue(StringTable.ResolveString(-1508993202), ref mFill);
        break;
      case 42:
        if (!InputParser.TryParseColorValue(value, ref mStroke))
          InputParser.TryParseColorValue(StringTable.ResolveString(-1508993168), ref mStroke);
        break;
      case 43:
        // A measure that doesn't parse becomes 0.
        if (!InputParser.TryParsePaintValue(value, ref mTop))
          mTop = (Measure)0f;
        break;
      case 44:
        if (!InputParser.TryParsePaintValue(value, ref mLeft))
          mLeft = (Measure)0f;
        break;
      case 45:
        // An unparsable value resets the bounds to the false flag with all four numbers at 0.
        if (!InputParser.TryParseBrushValue(value, ref mBounds))
          mBounds = new BoundsValue(false, 0f, 0f, 0f, 0f);
        break;
      case 46:
        // An unparsable value resets the layout to the false flag with default alignment and
        // anchor.
        if (!InputParser.TryParsePenValue(value, ref mLayout))
          mLayout = new Layout(false, default(Alignment4), default(Anchor2));
        break;
      case 72:
        if (!InputParser.TryParsePaintValue(value, ref mWidth))
          mWidth = (Measure)0f;
        break;
      case 73:
        if (!InputParser.TryParsePaintValue(value, ref mHeight))
          mHeight = (Measure)0f;
        break;
      default:
        base.OnAttributeSet(id, value);
        break;
    }
  }

  protected override void ClearNodes()
  {
    // The outline is cleared and dropped before the base clears its nodes.
    if (mOutline != null)
    {
      mOutline.Clear();
      mOutline = null;
    }

    base.ClearNodes();
  }
}
