/*
 * Holds a capture document whose children are pages (CaptureNode) and loose elements. GetPages
 * sorts these into a cached list, moves loose elements into the last page and creates a default
 * page when none exists. Any child insert, removal, move or clear drops that cache. Reset and
 * LoadDocument first call Validate, which clears the document unless a validating subscriber sets
 * its ref flag. Registered BufferedPanel layers are repainted after changes, and named nodes are
 * kept in a table keyed by string index.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Diagnostics;
using System.Xml;

#region Enumerationen
enum CaptureLevel
{
  Level0,
  Level1,
  Level2,
  Level3,
  Level4,
  Level5,
  Level6,
  Level7,
  Level8,
  Level9
}
enum CaptureVisibility
{
  Visible,
  Hidden
}
#endregion

/// <summary>
/// Result of a capture option string; Parsed marks that TryParse has filled it.
/// </summary>
internal struct CaptureOptions
{
  public bool Parsed;
  public CaptureLevel Level;
  public CaptureVisibility Visibility;

  /// <summary>
  /// Splits on spaces, tabs, line breaks and commas and skips the empty tokens that repeated
  /// separators produce. Each token sets either the level or the visibility, and the last one of a
  /// kind wins. An unknown token or a null string returns false and leaves p untouched. Settings
  /// not mentioned default to Level0 and Visible.
  /// </summary>
  public static bool TryParse(string s, ref CaptureOptions p)
  {
    if (s == null) return false;
    CaptureLevel level = CaptureLevel.Level0;
    CaptureVisibility visibility = CaptureVisibility.Visible;
    string[] wort;
    wort = s.Split(' ', '\r', '\n', '\t', ',');
    for (int i = 0; i < wort.Length; i++)
    {
      string h = wort[i];
      if (h == string.Empty) ;
      else if (h == StringTable.ResolveString(-1508991760)) level = CaptureLevel.Level0;
      else if (h == StringTable.ResolveString(-1508997796)) level = CaptureLevel.Level1;
      else if (h == StringTable.ResolveString(-1508997811)) level = CaptureLevel.Level2;
      else if (h == StringTable.ResolveString(-1508997774)) level = CaptureLevel.Level3;
      else if (h == StringTable.ResolveString(-1508997789)) level = CaptureLevel.Level4;
      else if (h == StringTable.ResolveString(-1508997872)) level = CaptureLevel.Level5;
      else if (h == StringTable.ResolveString(-1508997774)) level = CaptureLevel.Level6;
      else if (h == StringTable.ResolveString(-1508997887)) level = CaptureLevel.Level7;
      else if (h == StringTable.ResolveString(-1508997834)) level = CaptureLevel.Level8;
      else if (h == StringTable.ResolveString(-1508997849)) level = CaptureLevel.Level9;
      else if (h == StringTable.ResolveString(-1508997420)) visibility = CaptureVisibility.Visible;
      else if (h == StringTable.ResolveString(-1508997415)) visibility = CaptureVisibility.Hidden;
      else return false;
    }
    p.Level = level;
    p.Visibility = visibility;
    p.Parsed = true;
    return true;
  }
}

internal sealed class CaptureSurface : DocumentSettings
{
  protected DokumentListeRefreshedCallback refreshed;
  protected DokumentListeValidatingCallback validating;
  /// <summary>
  /// True while pages matches the current children; ClearChildren and the child-change overrides at
  /// the end of the class reset it.
  /// </summary>
  protected bool pagesBuilt;
  protected List<CaptureNode> pages = new List<CaptureNode>();
  protected List<BufferedPanel> layers = new List<BufferedPanel>();
  /// <summary>
  /// Named nodes are keyed by the StringIndex index of the name, not by the name string itself.
  /// </summary>
  protected Hashtable valuesByName = new Hashtable();
  ///<summary>aktuelle Nummer</summary>
  protected ulong uniqueCounter = 1;


  public CaptureSurface()
  {
    // The document serves as its own context.
    Context = this;
  }

  /// <summary>
  /// Handlers are multicast; Delegate.Remove leaves the list unchanged for a handler that was never
  /// added.
  /// </summary>
  public void AddRefreshed(DokumentListeRefreshedCallback e)
  {
    refreshed = (DokumentListeRefreshedCallback)Delegate.Combine(refreshed, e);
  }

  public void RemoveRefreshed(DokumentListeRefreshedCallback e)
  {
    refreshed = (DokumentListeRefreshedCallback)Delegate.Remove(refreshed, e);
  }

  public void AddValidating(DokumentListeValidatingCallback e)
  {
    validating = (DokumentListeValidatingCallback)Delegate.Combine(validating, e);
  }

  public void RemoveValidating(DokumentListeValidatingCallback e)
  {
    validating = (DokumentListeValidatingCallback)Delegate.Remove(validating, e);
  }
  public List<BufferedPanel> GetLayers()
  {
    return layers;
  }

  /// <summary>
  /// Returns the cached list while it is valid; otherwise it sorts the children into pages and
  /// loose elements, keeping child order.
  /// </summary>
  public List<CaptureNode> GetPages()
  {
    if (pagesBuilt) return pages;
    pages.Clear();
    List<TransformableElement> anStackListe = new List<TransformableElement>();
    TransformableElement zt;

    SegmentEnumerator ie = GetChildren().CreateEnumerator();
    try
    {
      while (ie.MoveNext())
      {
        zt = (TransformableElement)ie.GetCurrent();
        if (zt is CaptureNode) pages.Add((CaptureNode)zt);
        else anStackListe.Add(zt);
      }
    }
    finally
    {
      // The enumerator is disposed only if it implements IDisposable, as foreach would do.
      IDisposable disposable = (object)ie as IDisposable;
      if (disposable != null) disposable.Dispose();
    }
    // A document without pages gets one default page, so loose elements have somewhere to go and a
    // rebuilt list is never empty.
    if (pages.Count == 0)
    {
      CaptureNode ft = new CaptureNode(StringTable.ResolveString(-1508994825));
      AppendChild(ft);
      pages.Add(ft);
    }
    // Every loose element goes into the last page; for example, children [A, page1, B, page2]
    // leave both A and B inside page2.
    foreach (TransformableElement z in anStackListe)
    {
      MoveTo(z, pages[pages.Count - 1]);
    }
    // The flag is set after AppendChild and MoveTo, so a child-change override that clears it
    // during those calls cannot leave the cache marked stale.
    pagesBuilt = true;
    return pages;
  }

  /// <summary>
  /// Clears through Validate, then adds one default page and repaints every layer.
  /// </summary>
  public void Reset()
  {
    Validate();
    AddPage(StringTable.ResolveString(-1508994825));
    InvalidateLayers();
  }

  public bool LoadDocument(string p)
  {
    Validate();
    PerformanceTimer.Start(StringTable.ResolveString(-1508994843));
    PerformanceTimer.Reset(StringTable.ResolveString(-1508994834));
    var xml = new XmlDocument();
    // With no resolver, external DTDs and entities named in the file are not fetched.
    xml.XmlResolver = null;
    try
    {
      xml.Load(p);
      // Only the first element with the expected tag is loaded. The XmlNodeList indexer returns
      // null when the list is empty, so a file without that element yields false.
      XmlNode xn = xml.GetElementsByTagName(StringTable.ResolveString(-1508993716))[0];
      if (xn == null) return false;
      Load(xn);
    }
    catch (Exception)
    {
      return false;
    }
    InvalidateLayers();
    PerformanceTimer.Stop(StringTable.ResolveString(-1508994843));
    // Reports the elapsed time of the whole load, then the total, count and average of the second
    // timer, which was reset at the start.
    Trace.WriteLine(StringTable.ResolveString(-1508994920) + PerformanceTimer.GetElapsedMilliseconds(StringTable.ResolveString(-1508994843)).ToString(StringTable.ResolveString(-1508994889)) + StringTable.ResolveString(-1508994882));
    Trace.WriteLine(StringTable.ResolveString(-1508994911) + PerformanceTimer.GetTotalMilliseconds(StringTable.ResolveString(-1508994834)).ToString(StringTable.ResolveString(-1508994889)) + StringTable.ResolveString(-1508994882));
    Trace.WriteLine(StringTable.ResolveString(-1508995002) + PerformanceTimer.GetCount(StringTable.ResolveString(-1508994834)));
    Trace.WriteLine(StringTable.ResolveString(-1508994952) + PerformanceTimer.GetAverageMilliseconds(StringTable.ResolveString(-1508994834)).ToString(StringTable.ResolveString(-1508994889)) + StringTable.ResolveString(-1508994882));
    return true;
  }

  /// <summary>
  /// A subscriber cancels by setting the ref flag to true. Otherwise the children are cleared and
  /// refreshed subscribers are notified. Reset and LoadDocument carry on either way.
  /// </summary>
  public void Validate()
  {
    bool e = false;
    if (validating != null) validating(this, ref e);
    if (e) return;
    Clear();
    if (refreshed != null) refreshed(this);
  }

  /// <summary>
  /// Pages paint in list order, so later pages are drawn over earlier ones.
  /// </summary>
  public override void Paint(PaintEventArgs e)
  {
    e.Graphics.SmoothingMode = SmoothingMode.HighQuality;
    foreach (CaptureNode z in GetPages()) z.Paint(e);
  }

  /// <summary>
  /// The size is the bounds truncated to whole pixels, so 100.7 by 50.2 gives 100 by 50; the caller
  /// owns the returned bitmap.
  /// </summary>
  public Bitmap RenderToBitmap()
  {
    RectangleF rt = GetBounds();
    var bmp = new Bitmap((int)rt.Width, (int)rt.Height);
    Graphics g = Graphics.FromImage(bmp);
    Paint(new PaintEventArgs(g, Rectangle.Round(rt)));
    return bmp;
  }
  /// <summary>
  /// The new panel gets this document as its root, then all layers are repainted, not just the new
  /// one.
  /// </summary>
  public void AddLayer(BufferedPanel rt)
  {
    GetLayers().Add(rt);
    rt.SetRoot(this);
    InvalidateLayers();
  }
  /// <summary>
  /// Removing an unregistered panel trips the assertion only in debug builds; release builds ignore
  /// it.
  /// </summary>
  public void RemoveLayer(BufferedPanel rt)
  {
    bool b = GetLayers().Remove(rt);
    Debug.Assert(b);
  }

  public void ClearLayers()
  {
    layers.Clear();
  }

  public void InvalidateLayers()
  {
    foreach (BufferedPanel z in layers) z.Invalidate();
  }

  /// <summary>
  /// The rounded bounds grow by 5 pixels on each side, so (10, 10, 20, 20) becomes (5, 5, 30, 30)
  /// before every layer invalidates that area.
  /// </summary>
  public void InvalidateItem(TransformableElement o)
  {
    if (o == null) return;
    Rectangle r = Rectangle.Round(o.GetBounds());
    r.Inflate(5, 5);
    foreach (BufferedPanel z in layers) z.Invalidate(r);
  }

  /// <summary>
  /// One id is compared as a string and yields a page. All other ids go through StringIndex, and an
  /// unmapped index returns null, so callers must handle null.
  /// </summary>
  public Node2 CreateItem(string id)
  {
    Node2 t = null;
    if (id == StringTable.ResolveString(-1508993540)) return new CaptureNode();
    switch (StringIndex.GetIndex(id))
    {
      case 2:
        t = new ThumbnailView2();
        break;
      case 6:
        t = new ControlHandle();
        break;
      case 7:
        t = new CompositeShape();
        break;
      case 9:
        t = new LineShape();
        break;
      case 14:
        t = new ImageElementLoader();
        break;
      case 16:
        t = new ClosedPathElement();
        break;
      case 17:
        t = new PathElement2();
        break;
      case 19:
        t = new RoundedRectangle2();
        break;
      default:
        t = null;
        break;
    }
    return t;
  }

  public void AddPage(string label)
  {
    CaptureNode t = new CaptureNode(label);
    AppendChild(t);
  }

  /// <summary>
  /// Goes through GetPages so a stale cache is rebuilt first; an index outside 0..Count-1 throws.
  /// </summary>
  public CaptureNode GetPage(int idx)
  {
    List<CaptureNode> list = GetPages();
    return list[idx];
  }

  /// <summary>
  /// Indexes the pages field directly without rebuilding, so the index refers to the list from the
  /// last GetPages call.
  /// </summary>
  public void SetPageText(int index, string ht)
  {
    CaptureNode t = pages[index];
    t.SetLabel(ht);
  }

  public TransformableElement HitTest(PointF s)
  {
    return HitTestAt(s, -1);
  }
  /// <summary>
  /// With r = -1, every page is searched from last to first and the first hit is returned. Any
  /// other value searches only that page and must be a valid page index.
  /// </summary>
  public TransformableElement HitTestAt(PointF s, int r)
  {
    switch (r)
    {
      case -1:
        for (int i = GetPages().Count - 1; i >= 0; i--)
        {
          TransformableElement t = GetPages()[i].HitTest(s);
          if (t != null) return t;
        }
        return null;
      default:
        return GetPages()[r].HitTest(s);
    }
  }

  /// <summary>
  /// A non-null, unused name is returned unchanged; otherwise numbered candidates are tried. For
  /// example, with prefix "Item", counter 1 and "Item1" taken, "Item2" is returned and the counter
  /// ends at 3. ClearChildren does not reset the counter, so numbers keep rising.
  /// </summary>
  public string MakeUniqueName(string name, string prefix)
  {
    if (name != null && GetNamedValue(name) == null) return name;
    string candidate = prefix;
    do
    {
      candidate = prefix + uniqueCounter++;
    } while (GetNamedValue(candidate) != null);
    return candidate;
  }

  /// <summary>
  /// A null value removes the entry instead of storing null, so GetNamedValue treats removed and
  /// never-set names alike.
  /// </summary>
  public void SetNamedValue(Node2 value, string name)
  {
    int key = StringIndex.GetIndex(name);
    if (value == null)
    {
      valuesByName.Remove(key);
      return;
    }
    valuesByName[key] = value;
  }

  public Node2 GetNamedValue(string name)
  {
    int key = StringIndex.GetIndex(name);
    if (valuesByName.Contains(key)) return (Node2)valuesByName[key];
    return null;
  }

  /// <summary>
  /// The named values and the page cache are dropped along with the children, so GetPages rebuilds
  /// on its next call.
  /// </summary>
  protected override void ClearChildren()
  {
    if (this.valuesByName != null) valuesByName.Clear();
    if (pages != null)
    {
      pages.Clear();
    }
    pagesBuilt = false;
    base.ClearChildren();
  }

  /// <summary>
  /// Each child change marks the page cache stale before the base class handles the event.
  /// </summary>
  protected override void RaiseChildInserted(Node2 e, Node2 m)
  {
    pagesBuilt = false;
    base.RaiseChildInserted(e, m);
  }

  protected override void RaiseChildRemoved(Node2 e, Node2 m)
  {
    pagesBuilt = false;
    base.RaiseChildRemoved(e, m);
  }

  protected override void RaiseChildMoved(Node2 e, Node2 m, Node2 a)
  {
    pagesBuilt = false;
    base.RaiseChildMoved(e, m, a);
  }
}
