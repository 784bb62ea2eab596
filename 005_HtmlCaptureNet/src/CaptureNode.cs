/*
 * A page node of the capture tree. It holds a label, set by the constructor, by SetLabel or by a
 * loaded attribute with index 32, and it finds the topmost child element under a point.
 */
using System.Drawing;
using System.Xml;

internal sealed class CaptureNode : CompositeShape
{
  private IBrowser browser;
  private Syteren.HtmlCaptureNet.Status status;
  private Bitmap image;
  private Bitmap previousImage;
  private string label;
  private CaptureSettings settings = new CaptureSettings();
  private ThumbnailOptions thumbnailOptions = new ThumbnailOptions();

  public CaptureNode(string n)
  {
    label = n;
  }

  public CaptureNode()
  {
    label = StringTable.ResolveString(-1508995015);
  }

  public string GetLabel()
  {
    return label;
  }

  public void SetLabel(string value)
  {
    label = value;
  }

  public TransformableElement HitTest(PointF point)
  {
    // Children are walked from last to first, so later children win. Each one receives a fixed
    // string through Capture before its region is checked. Null means that no child contains the
    // point.
    Node2 node = GetLastChild();
    while (node != null)
    {
      TransformableElement element = node as TransformableElement;
      if (element != null)
      {
        element.Capture(StringTable.ResolveString(-1508995025));
        if (element.GetRegion().IsVisible(point)) return element;
      }
      node = node.GetPreviousSibling();
    }
    return null;
  }

  protected override void LoadChildren(XmlNode xn)
  {
    // The attribute is read before base.LoadChildren runs, so it is applied before any child is
    // loaded.
    ReadAttribute(xn.Attributes[StringTable.ResolveString(-1508993594)]);
    base.LoadChildren(xn);
  }

  /// <summary>
  /// Index 32 sets the label and is not forwarded; every other index goes to the base class.
  /// </summary>
  protected override void ApplyAttribute(int index, string value)
  {
    if (index == 32)
    {
      label = value;
      return;
    }
    base.ApplyAttribute(index, value);
  }
}
