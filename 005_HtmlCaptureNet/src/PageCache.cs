#define TRACE
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System;
using System.Diagnostics;
using System.Xml;

/// <summary>
/// PageCache holds the pages of a document and the views which display them.
/// </summary>
sealed class PageCache : StyledElement2
{
    //================================ Data Members ================================

    protected PageCacheChangedCallback Changed;
    /// <summary>
    /// Handlers can set the flag to cancel the clear that RaiseChanged2 would otherwise perform.
    /// </summary>
    protected PageCacheValidatingCallback Validating;
    /// <summary>
    /// False means Pages is stale and GetPages rebuilds it from the child nodes; insert, remove,
    /// move and ClearNodes all reset it.
    /// </summary>
    protected bool Loaded;
    protected List<Page> Pages = new List<Page>();
    protected List<CanvasPanel> Views = new List<CanvasPanel>();
    protected Hashtable EntriesByKey = new Hashtable();
    /// <summary>
    /// Counter for generated names; it only grows, so numbers are never reused within a document,
    /// even after entries are removed.
    /// </summary>
    protected ulong NameCounter = 1;

    //================================ Public Members ================================

    /// <summary>
    /// Creates a new PageCache.
    /// </summary>
    public PageCache()
    {
        // The cache is the owner of its own tree.
        Owner = this;
    }

    public void AddChangedHandler(PageCacheChangedCallback e)
    {
        Changed += e;
    }

    public void RemoveChangedHandler(PageCacheChangedCallback e)
    {
        Changed -= e;
    }

    public void AddValidatingHandler(PageCacheValidatingCallback e)
    {
        Validating += e;
    }

    public void RemoveValidatingHandler(PageCacheValidatingCallback e)
    {
        Validating -= e;
    }

    public List<CanvasPanel> GetViews()
    {
        return Views;
    }

    /// <summary>
    /// Get the pages of the document.<br/>
    /// Child shapes which are not pages are moved into the last page.
    /// </summary>
    /// <returns>the list of pages</returns>
    public List<Page> GetPages()
    {
        // The page list is rebuilt lazily, only after a structural change has reset Loaded.
        if (!Loaded)
        {
            Pages.Clear();
            List<TransformableShape> childShapes = new List<TransformableShape>();

            // The cursor is disposed in the finally block if it supports IDisposable, so an
            // exception thrown by the cast below still releases it.
            NodeCursor children = GetChildren().abb();
            try
            {
                while (children.MoveNext())
                {
                    // Every child must be a TransformableShape; any other node makes this cast
                    // throw.
                    TransformableShape shape = (TransformableShape)children.Current();

                    if (shape is Page)
                    {
                        Pages.Add((Page)shape);
                    }
                    else
                    {
                        childShapes.Add(shape);
                    }
                }
            }
            finally
            {
                IDisposable disposable = children as IDisposable;
                if (disposable != null)
                {
                    disposable.Dispose();
                }
            }

            // make sure there is at least one page
            if (Pages.Count == 0)
            {
                Page page = new Page(StringTable.ResolveString(-1508994825));
                Append(page);
                Pages.Add(page);
            }

            // move the other shapes into the last page
            foreach (TransformableShape childShape in childShapes)
            {
                // AppendTo moves the shape, which raises a moved event and resets Loaded; setting
                // it afterwards keeps this pass from being seen as stale.
                AppendTo(childShape, Pages[Pages.Count - 1]);
            }

            Loaded = true;
        }
        return Pages;
    }

    /// <summary>
    /// Clear the document and start again with a single empty page.
    /// </summary>
    public void Refresh()
    {
        // If a validating handler cancels, nothing is cleared, but a page is still appended to the
        // existing content.
        RaiseChanged2();
        AddPage(StringTable.ResolveString(-1508994825));
        InvalidateViews();
    }

    public bool LoadFile(string fileName)
    {
        // A cancelled clear means the file loads on top of the current content.
        RaiseChanged2();

        PerformanceTimer3.StartTimer(StringTable.ResolveString(-1508994843));
        PerformanceTimer3.ResetTimer(StringTable.ResolveString(-1508994834));

        XmlDocument document = new XmlDocument();
        // A null resolver stops the load from fetching external DTDs or entities.
        document.XmlResolver = null;
        try
        {
            document.Load(fileName);

            // The indexer yields null when the tag is absent, so the check below covers a file
            // without the root element.
            XmlNode node = document.GetElementsByTagName(StringTable.ResolveString(-1508993716))[0];
            if (node == null)
            {
                return false;
            }

            Load(node);
        }
        catch (Exception)
        {
            return false;
        }

        InvalidateViews();

        PerformanceTimer3.StopTimer(StringTable.ResolveString(-1508994843));
        Trace.WriteLine(StringTable.ResolveString(-1508994920) + PerformanceTimer3.GetLastMilliseconds(StringTable.ResolveString(-1508994843)).ToString(StringTable.ResolveString(-1508994889)) + StringTable.ResolveString(-1508994882));
        Trace.WriteLine(StringTable.ResolveString(-1508994911) + PerformanceTimer3.GetTotalMilliseconds(StringTable.ResolveString(-1508994834)).ToString(StringTable.ResolveString(-1508994889)) + StringTable.ResolveString(-1508994882));
        Trace.WriteLine(StringTable.ResolveString(-1508995002) + PerformanceTimer3.GetHitCount(StringTable.ResolveString(-1508994834)));
        Trace.WriteLine(StringTable.ResolveString(-1508994952) + PerformanceTimer3.GetAverageMilliseconds(StringTable.ResolveString(-1508994834)).ToString(StringTable.ResolveString(-1508994889)) + StringTable.ResolveString(-1508994882));
        return true;
    }

    /// <summary>
    /// Ask the validating handlers and, unless one of them cancels, clear the document and notify the changed handlers.
    /// </summary>
    public void RaiseChanged2()
    {
        bool cancel = false;
        if (Validating != null)
        {
            Validating(this, ref cancel);
        }

        if (!cancel)
        {
            Clear();
            if (Changed != null)
            {
                Changed(this);
            }
        }
    }

    /// <summary>
    /// Pages paint in list order, so later pages draw over earlier ones, matching the top-down
    /// order of HitTestAt.
    /// </summary>
    public override void Paint(PaintEventArgs e)
    {
        e.Graphics.SmoothingMode = SmoothingMode.HighQuality;
        // paint all pages
        foreach (Page page in GetPages())
        {
            page.Paint(e);
        }
    }

    public Bitmap RenderToBitmap()
    {
        RectangleF boundingRectangle = GetBounds();
        // The size is truncated to whole pixels; an empty document with zero bounds makes the
        // Bitmap constructor throw.
        Bitmap bmp = new Bitmap((int)boundingRectangle.Width, (int)boundingRectangle.Height);
        // The Graphics object is not disposed here, and the caller owns the returned bitmap.
        Graphics g = Graphics.FromImage(bmp);

        Paint(new PaintEventArgs(g, Rectangle.Round(boundingRectangle)));

        return bmp;
    }

    public void AddView(CanvasPanel view)
    {
        Views.Add(view);
        view.SetContent(this);
        InvalidateViews();
    }

    public void RemoveView(CanvasPanel view)
    {
        Views.Remove(view);
    }

    public void ClearViews()
    {
        Views.Clear();
    }

    public void InvalidateViews()
    {
        foreach (CanvasPanel view in Views)
        {
            view.Invalidate();
        }
    }

    public void InvalidateItem(TransformableShape item)
    {
        if (item == null)
        {
            return;
        }

        Rectangle invalidateRect = Rectangle.Round(item.GetBounds());
        // The 5-pixel margin on each side covers strokes and handles drawn just outside the shape
        // bounds, e.g. bounds 10,10,20x20 invalidate 5,5,30x30.
        invalidateRect.Inflate(5, 5);

        foreach (CanvasPanel view in Views)
        {
            view.Invalidate(invalidateRect);
        }
    }

    public DocumentNode CreateByType(string typeName)
    {
        DocumentNode node = null;

        // The page type is compared by name before the index lookup; unknown type names return
        // null.
        if (typeName == StringTable.ResolveString(-1508993540))
        {
            return new Page();
        }

        switch (StringTable2.GetIndex(typeName))
        {
            case 2:
                {
                    node = new PinMarker();
                    break;
                }
            case 6:
                {
                    node = new EllipseElement();
                    break;
                }
            case 7:
                {
                    node = new ShapeGroup();
                    break;
                }
            case 9:
                {
                    node = new BoxBorder();
                    break;
                }
            case 14:
                {
                    node = new PaletteItem();
                    break;
                }
            case 16:
                {
                    node = new PathElement3();
                    break;
                }
            case 17:
                {
                    node = new LabelShape();
                    break;
                }
            case 19:
                {
                    node = new RoundedRectangleShape();
                    break;
                }
            default:
                {
                    node = null;
                    break;
                }
        }

        return node;
    }

    public void AddPage(string name)
    {
        Page page = new Page(name);
        Append(page);
    }

    public Page GetPage(int index)
    {
        // This returns the page at the index; the page stays in the document.
        return GetPages()[index];
    }

    public void RenamePage(int index, string name)
    {
        // GetPages rebuilds the list if a structural change has made it stale.
        Page page = GetPages()[index];
        page.SetName(name);
    }

    /// <summary>
    /// Find the shape at the given point, searching the pages from the top-most one down.
    /// </summary>
    /// <param name="point">The location to hit test</param>
    /// <returns>The top-most shape or null if no shape at location</returns>
    public TransformableShape HitTest(PointF point)
    {
        return HitTestAt(point, -1);
    }

    /// <summary>
    /// Find the shape at the given point in the page at the given index.<br/>
    /// With index -1 all pages are searched from the last to the first.
    /// </summary>
    /// <param name="point">The location to hit test</param>
    /// <param name="index">The page index, or -1 for all pages</param>
    /// <returns>the shape at location or null if no shape found</returns>
    public TransformableShape HitTestAt(PointF point, int index)
    {
        // With -1 the pages are searched last to first, so the page painted on top wins.
        if (index == -1)
        {
            for (int i = GetPages().Count - 1; i >= 0; i--)
            {
                TransformableShape shape = GetPages()[i].HitTest(point);
                if (shape != null)
                {
                    return shape;
                }
            }
            return null;
        }
        else
        {
            return GetPages()[index].HitTest(point);
        }
    }

    public string MakeUniqueName(string name, string prefix)
    {
        // A free requested name is kept; a null or taken name falls back to prefix plus counter,
        // e.g. "shape" and 3 gives "shape3".
        if (name != null && FindEntry(name) == null)
        {
            return name;
        }

        string newName;
        do
        {
            newName = prefix + NameCounter;
            NameCounter++;
        }
        while (FindEntry(newName) != null);

        return newName;
    }

    public void SetEntry(DocumentNode node, string name)
    {
        // Entries are keyed by the name's index in StringTable2, not by the string, so two names
        // with the same index share one slot.
        int key = StringTable2.GetIndex(name);
        if (node == null)
        {
            // A null node removes the entry for that name.
            EntriesByKey.Remove(key);
        }
        else
        {
            EntriesByKey[key] = node;
        }
    }

    public DocumentNode FindEntry(string name)
    {
        int key = StringTable2.GetIndex(name);
        if (EntriesByKey.Contains(key))
        {
            return (DocumentNode)EntriesByKey[key];
        }
        return null;
    }

    //================================ Protected Members ================================

    /// <summary>
    /// Clear the cached pages and named entries.
    /// </summary>
    protected override void ClearNodes()
    {
        // The null checks are needed because base construction may call ClearNodes before the
        // field initializers here have run.
        if (EntriesByKey != null)
        {
            EntriesByKey.Clear();
        }
        if (Pages != null)
        {
            Pages.Clear();
        }
        Loaded = false;
        base.ClearNodes();
    }

    protected override void RaiseInserted(DocumentNode node, DocumentNode parent)
    {
        // Any structural change makes the cached page list stale.
        Loaded = false;
        base.RaiseInserted(node, parent);
    }

    protected override void RaiseRemoved(DocumentNode node, DocumentNode parent)
    {
        Loaded = false;
        base.RaiseRemoved(node, parent);
    }

    protected override void RaiseMoved(DocumentNode node, DocumentNode oldParent, DocumentNode newParent)
    {
        Loaded = false;
        base.RaiseMoved(node, oldParent, newParent);
    }
}
