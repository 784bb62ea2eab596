/*
 * Splits a surface's child tree into pages, draws and hit-tests those pages, loads the tree from
 * XML, and hands out unique registered names. GetItems rebuilds a cached page list whenever Loaded
 * is false. The child-change hooks and ClearChildren reset that flag, so callers see current pages
 * as long as they read them through GetItems. Attached ContentPanels are repainted after loads,
 * updates, new components and item changes. Defining TRACE keeps the Trace.WriteLine timing output
 * in LoadXml compiled in.
 */
#define TRACE

using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Xml;

internal sealed class Diagram : Surface
{
  /// <summary>
  /// Multicast handlers raised by Revalidate after the tree has been cleared.
  /// </summary>
  protected DiagramChangedCallback Changed;
  /// <summary>
  /// Raised before clearing; any handler can set the shared ref flag to cancel the clear.
  /// </summary>
  protected DiagramValidatingCallback Validating;
  /// <summary>
  /// True while Items matches the current children; cleared by every structural change.
  /// </summary>
  protected bool Loaded;
  /// <summary>
  /// Cache of the PageCapture children, valid only while Loaded is true.
  /// </summary>
  protected List<PageCapture> Items = new List<PageCapture>();
  protected List<ContentPanel> Components = new List<ContentPanel>();
  /// <summary>
  /// Maps StringTable3.GetIndex(name) to the registered node; it is not keyed by the name string.
  /// </summary>
  protected Hashtable NamedItems = new Hashtable();
  /// <summary>
  /// Suffix for generated names. It only ever grows and is not reset when children are cleared.
  /// </summary>
  protected ulong UniqueCounter = 1ul;

  public Diagram()
  {
    // The diagram acts as its own owner.
    Owner = this;
  }

  public void AddChanged(DiagramChangedCallback handler)
  {
    Changed += handler;
  }

  public void RemoveChanged(DiagramChangedCallback handler)
  {
    Changed -= handler;
  }

  public void AddValidating(DiagramValidatingCallback handler)
  {
    Validating += handler;
  }

  public void RemoveValidating(DiagramValidatingCallback handler)
  {
    Validating -= handler;
  }

  public List<ContentPanel> GetComponents()
  {
    return Components;
  }

  public List<PageCapture> GetItems()
  {
    // Rebuilds only when stale. For example, children [A(page), x, B(page), y] give Items = [A,
    // B], and x and y are then moved under B.
    if (!Loaded)
    {
      Items.Clear();
      List<CanvasItem> others = new List<CanvasItem>();

      ShapeCursor cursor = GetChildren().dae();
      try
      {
        while (cursor.Advance())
        {
          CanvasItem item = (CanvasItem)cursor.GetCurrent();
          if (item is PageCapture)
            Items.Add((PageCapture)item);
          else
            others.Add(item);
        }
      }
      finally
      {
        // The cursor is disposed only if its runtime type implements IDisposable.
        IDisposable disposable = cursor as IDisposable;
        if (disposable != null)
          disposable.Dispose();
      }

      // A diagram always ends up with at least one page, so the Items[Items.Count - 1] below has
      // an element to index.
      if (Items.Count == 0)
      {
        PageCapture page = new PageCapture(StringTable.ResolveString(-1508994825));
        AppendChild(page);
        Items.Add(page);
      }

      // Loose items are attached to the last page found, or to the page just created.
      foreach (CanvasItem other in others)
      {
        ReparentChild(other, Items[Items.Count - 1]);
      }

      // Set after the appends and moves, so the cache is marked current even if those calls reach
      // the child hooks that clear the flag.
      Loaded = true;
    }

    return Items;
  }

  /// <summary>
  /// Revalidate may be cancelled, but the new page is added and the panels repainted either way.
  /// </summary>
  public void Update()
  {
    Revalidate();
    AddItem(StringTable.ResolveString(-1508994825));
    InvalidateComponents();
  }

  public bool LoadXml(string path)
  {
    Revalidate();
    TimingStats.Start(StringTable.ResolveString(-1508994843));
    TimingStats.Reset(StringTable.ResolveString(-1508994834));

    XmlDocument document = new XmlDocument();
    // With no resolver, external resources such as DTDs are not fetched while loading.
    document.XmlResolver = null;

    try
    {
      document.Load(path);

      // XmlNodeList's indexer returns null when no element matches, which the check below catches.
      XmlNode root = document.GetElementsByTagName(StringTable.ResolveString(-1508993716))[0];
      if (root == null)
        return false;

      LoadXml(root);
    }
    catch (Exception)
    {
      // Any failure while loading or parsing the file yields false.
      return false;
    }

    InvalidateComponents();
    TimingStats.Stop(StringTable.ResolveString(-1508994843));

    Trace.WriteLine(StringTable.ResolveString(-1508994920) + TimingStats.GetLastMilliseconds(StringTable.ResolveString(-1508994843)).ToString(StringTable.ResolveString(-1508994889)) + StringTable.ResolveString(-1508994882));
    Trace.WriteLine(StringTable.ResolveString(-1508994911) + TimingStats.GetTotalMilliseconds(StringTable.ResolveString(-1508994834)).ToString(StringTable.ResolveString(-1508994889)) + StringTable.ResolveString(-1508994882));
    Trace.WriteLine(StringTable.ResolveString(-1508995002) + TimingStats.GetCount(StringTable.ResolveString(-1508994834)));
    Trace.WriteLine(StringTable.ResolveString(-1508994952) + TimingStats.GetAverageMilliseconds(StringTable.ResolveString(-1508994834)).ToString(StringTable.ResolveString(-1508994889)) + StringTable.ResolveString(-1508994882));

    return true;
  }

  public void Revalidate()
  {
    bool cancel = false;

    // Every handler gets the same cancel variable by ref, so a handler later in the chain sees an
    // earlier one's choice.
    if (Validating != null)
      Validating(this, ref cancel);

    if (!cancel)
    {
      ClearTree();
      if (Changed != null)
        Changed(this);
    }
  }

  public override void DrawContent(PaintEventArgs e)
  {
    e.Graphics.SmoothingMode = SmoothingMode.HighQuality;

    // Pages are painted in list order, so later pages draw over earlier ones.
    foreach (PageCapture page in GetItems())
    {
      page.DrawContent(e);
    }
  }

  public Bitmap CreateBitmap()
  {
    RectangleF bounds = GetBounds();
    // The casts truncate: bounds of 100.7 by 50.2 give a 100 by 50 bitmap. A zero width or height
    // makes the Bitmap constructor throw.
    Bitmap bitmap = new Bitmap((int)bounds.Width, (int)bounds.Height);

    using (Graphics graphics = Graphics.FromImage(bitmap))
    {
      DrawContent(new PaintEventArgs(graphics, Rectangle.Round(bounds)));
    }

    return bitmap;
  }

  public void AddComponent(ContentPanel panel)
  {
    Components.Add(panel);
    // Links the panel to this diagram before the first repaint.
    panel.SetContent(this);
    InvalidateComponents();
  }

  public void RemoveComponent(ContentPanel panel)
  {
    Components.Remove(panel);
  }

  public void ClearComponents()
  {
    Components.Clear();
  }

  public void InvalidateComponents()
  {
    foreach (ContentPanel panel in Components)
    {
      panel.Invalidate();
    }
  }

  public void InvalidateItem(CanvasItem item)
  {
    if (item == null)
      return;

    // Grown by 5 on every side: bounds (10, 10, 20, 20) give (5, 5, 30, 30).
    Rectangle area = Rectangle.Round(item.GetBounds());
    area.Inflate(5, 5);

    foreach (ContentPanel panel in Components)
    {
      panel.Invalidate(area);
    }
  }

  public XmlNodeBase CreateItem(string name)
  {
    XmlNodeBase item = null;

    // This one resolved name is checked first and yields a PageCapture. Any other name goes
    // through StringTable3, and indices without a case return null.
    if (name == StringTable.ResolveString(-1508993540))
      return new PageCapture();

    switch (StringTable3.GetIndex(name))
    {
      case 2:
        item = new ThumbnailView();
        break;
      case 6:
        item = new Marker();
        break;
      case 7:
        item = new CompositeElement();
        break;
      case 9:
        item = new GroupElement2();
        break;
      case 14:
        item = new ImageElement();
        break;
      case 16:
        item = new TextElement();
        break;
      case 17:
        item = new PathElement();
        break;
      case 19:
        item = new RoundedRectangleShape2();
        break;
      default:
        break;
    }

    return item;
  }

  public void AddItem(string name)
  {
    PageCapture page = new PageCapture(name);
    AppendChild(page);
  }

  public PageCapture GetItem(int index)
  {
    List<PageCapture> items = GetItems();
    return items[index];
  }

  public void RenameItem(int index, string name)
  {
    // Goes through GetItems, so the page list is rebuilt first when it is stale.
    GetItems()[index].SetPageName(name);
  }

  public CanvasItem HitTest(PointF point)
  {
    // -1 means search all pages.
    return HitTestFrom(point, -1);
  }

  public CanvasItem HitTestFrom(PointF point, int pageIndex)
  {
    if (pageIndex != -1)
      return GetItems()[pageIndex].FindElementAt(point);

    // Pages are searched last to first, matching the paint order, so the topmost hit wins.
    for (int i = GetItems().Count - 1; i >= 0; i--)
    {
      CanvasItem hit = GetItems()[i].FindElementAt(point);
      if (hit != null)
        return hit;
    }

    return null;
  }

  public string MakeUniqueName(string name, string prefix)
  {
    // A null or already registered name falls through to generated names.
    if (name != null && Find(name) == null)
      return name;

    string candidate;
    do
    {
      // With prefix "p" and UniqueCounter at 3, if "p3" is taken the result is "p4" and the
      // counter ends at 5.
      candidate = prefix + UniqueCounter++;
    }
    while (Find(candidate) != null);

    return candidate;
  }

  public void Register(XmlNodeBase node, string name)
  {
    int key = StringTable3.GetIndex(name);

    // Passing a null node unregisters the name.
    if (node == null)
      NamedItems.Remove(key);
    else
      NamedItems[key] = node;
  }

  public XmlNodeBase Find(string name)
  {
    int key = StringTable3.GetIndex(name);

    if (NamedItems.Contains(key))
      return (XmlNodeBase)NamedItems[key];

    return null;
  }

  protected override void ClearChildren()
  {
    if (NamedItems != null)
      NamedItems.Clear();

    if (Items != null)
      Items.Clear();

    // The page cache is rebuilt on the next GetItems call.
    Loaded = false;
    base.ClearChildren();
  }

  protected override void OnChildAdded(XmlNodeBase child, XmlNodeBase parent)
  {
    Loaded = false;
    base.OnChildAdded(child, parent);
  }

  protected override void OnChildRemoved(XmlNodeBase child, XmlNodeBase parent)
  {
    Loaded = false;
    base.OnChildRemoved(child, parent);
  }

  protected override void OnChildMoved(XmlNodeBase child, XmlNodeBase oldParent, XmlNodeBase newParent)
  {
    Loaded = false;
    base.OnChildMoved(child, oldParent, newParent);
  }
}
