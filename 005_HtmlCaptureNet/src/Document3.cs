/// <summary>
/// Holds the root of a document tree whose top-level children are capture sessions, keeps a cached
/// list of those sessions, and drives painting, hit testing and redraw of attached chart panels.
/// GetEntries rebuilds that cache whenever LayoutValid is false, which ResetTreeCore and the add,
/// remove and move notifications set, so tree edits and reads stay in step. Validate runs
/// cancellable callbacks before resetting the tree, and Reset and LoadFromFile both start with it
/// before rebuilding content. Named elements are registered in Tags by catalog id, and UniqueName
/// uses that registry with a running counter to produce free names.
/// </summary>
internal sealed class Document3 : StyledElement
{
    /// <summary>
    /// Multicast callbacks fired after a Validate that was not cancelled; changed only through
    /// AddValidated and RemoveValidated.
    /// </summary>
    protected Document3ValidatedCallback Validated;

    /// <summary>
    /// Callbacks fired first in Validate; any of them can set the ref flag to stop the reset.
    /// </summary>
    protected Document3ValidatingCallback Validating;

    /// <summary>
    /// True while Entries matches the current children; cleared by every structural change
    /// notification and by ResetTreeCore.
    /// </summary>
    protected bool LayoutValid;

    /// <summary>
    /// Cached top-level sessions in child order, valid only while LayoutValid is true.
    /// </summary>
    protected System.Collections.Generic.List<CaptureSession> Entries;

    protected System.Collections.Generic.List<ChartPanel> Views;

    /// <summary>
    /// Registry of named elements keyed by the integer id that ElementCatalog.GetId returns for the
    /// name, not by the name string.
    /// </summary>
    protected System.Collections.Hashtable Tags;

    /// <summary>
    /// Suffix source for UniqueName; starts at 1 and is not reset by ResetTreeCore, so generated
    /// names keep counting up.
    /// </summary>
    protected ulong NameCounter;

    public Document3()
    {
        this.Entries = new System.Collections.Generic.List<CaptureSession>();
        this.Views = new System.Collections.Generic.List<ChartPanel>();
        this.Tags = new System.Collections.Hashtable();
        this.NameCounter = (ulong)1;
        this.context = this;
    }

    public void AddValidated(Document3ValidatedCallback callback)
    {
        this.Validated = ((Document3ValidatedCallback)(object)System.Delegate.Combine(this.Validated, callback));
    }

    public void RemoveValidated(Document3ValidatedCallback callback)
    {
        this.Validated = ((Document3ValidatedCallback)(object)System.Delegate.Remove(this.Validated, callback));
    }

    public void AddValidating(Document3ValidatingCallback callback)
    {
        this.Validating = ((Document3ValidatingCallback)(object)System.Delegate.Combine(this.Validating, callback));
    }

    public void RemoveValidating(Document3ValidatingCallback callback)
    {
        this.Validating = ((Document3ValidatingCallback)(object)System.Delegate.Remove(this.Validating, callback));
    }

    public System.Collections.Generic.List<ChartPanel> GetViews()
    {
        return this.Views;
    }

    public System.Collections.Generic.List<CaptureSession> GetEntries()
    {
        if (!this.LayoutValid)
        {
            // Rebuilds from scratch: each child that is a CaptureSession becomes an entry in child
            // order, and all other children are collected to be moved afterwards.
            this.Entries.Clear();
            System.Collections.Generic.List<Element2> others = new System.Collections.Generic.List<Element2>();
            {
                ItemCursor cursor;
                cursor = this.GetChildren().ayi();
                // The cursor is disposed in finally only when it implements IDisposable, so an
                // exception during the walk still releases it.
                try
                {
                    while (cursor.MoveNext())
                    {
                        Element2 child;
                        child = ((Element2)cursor.Current);
                        if (child is CaptureSession)
                        {
                            this.Entries.Add((CaptureSession)child);
                        }
                        else
                        {
                            others.Add(child);
                        }
                    }
                }
                finally
                {
                    {
                        System.IDisposable disposable = cursor as System.IDisposable;
                        if (disposable != null)
                        {
                            disposable.Dispose();
                        }
                    }
                }
            }
            // With no session among the children a default one is appended, so the returned list
            // is never empty and Entries[Count - 1] below is valid.
            if (this.Entries.Count == 0)
            {
                CaptureSession session;
                session = new CaptureSession(StringTable.ResolveString(-1508994825));
                this.AppendChild(session);
                this.Entries.Add(session);
            }
            {
                System.Collections.Generic.List<Element2>.Enumerator enumerator;
                enumerator = others.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    Element2 other;
                    other = enumerator.Current;
                    {
                        // Non-session children are moved under the last session; e.g. children [A,
                        // S1, B, S2] give entries [S1, S2] and move A and B into S2.
                        this.ReparentChild(other, this.Entries[this.Entries.Count - 1]);
                    }
                }
            }
            // Marked valid only after the appends and moves of this pass have been made.
            this.LayoutValid = true;
        }
        return this.Entries;
    }

    public void Reset()
    {
        // AddEntry and InvalidateViews run even when a Validating handler cancelled the reset.
        this.Validate();
        this.AddEntry(StringTable.ResolveString(-1508994825));
        this.InvalidateViews();
    }

    public bool LoadFromFile(string fileName)
    {
        this.Validate();
        PerformanceTimer2.Start(StringTable.ResolveString(-1508994843));
        PerformanceTimer2.Reset(StringTable.ResolveString(-1508994834));
        System.Xml.XmlDocument xmldocument;
        xmldocument = new System.Xml.XmlDocument();
        // A null XmlResolver stops XmlDocument from resolving external resources such as DTDs
        // while loading.
        xmldocument.XmlResolver = null;
        System.Xml.XmlNode root;
        try
        {
            xmldocument.Load(fileName);
            // Only the first matching element anywhere in the file is read; XmlNodeList returns
            // null for index 0 when there is none, which the check below catches.
            root = xmldocument.GetElementsByTagName(StringTable.ResolveString(-1508993716))[0];
            if (root == null)
            {
                return false;
            }
            this.ReadXml(root);
        }
        catch (System.Exception)
        {
            // Any load or parse failure returns false, after Validate has already run.
            return false;
        }
        this.InvalidateViews();
        PerformanceTimer2.Stop(StringTable.ResolveString(-1508994843));
        // Writes the elapsed time of this load and the accumulated counter figures to the trace
        // listeners.
        System.Diagnostics.Trace.WriteLine(StringTable.ResolveString(-1508994920) + PerformanceTimer2.LastElapsedMilliseconds(StringTable.ResolveString(-1508994843)).ToString(StringTable.ResolveString(-1508994889)) + StringTable.ResolveString(-1508994882));
        System.Diagnostics.Trace.WriteLine(StringTable.ResolveString(-1508994911) + PerformanceTimer2.TotalMilliseconds(StringTable.ResolveString(-1508994834)).ToString(StringTable.ResolveString(-1508994889)) + StringTable.ResolveString(-1508994882));
        System.Diagnostics.Trace.WriteLine(StringTable.ResolveString(-1508995002) + PerformanceTimer2.Count(StringTable.ResolveString(-1508994834)));
        System.Diagnostics.Trace.WriteLine(StringTable.ResolveString(-1508994952) + PerformanceTimer2.AverageMilliseconds(StringTable.ResolveString(-1508994834)).ToString(StringTable.ResolveString(-1508994889)) + StringTable.ResolveString(-1508994882));
        return true;
    }

    public void Validate()
    {
        bool cancel;
        cancel = false;
        if (this.Validating != null)
        {
            // Handlers run in subscription order and share one cancel flag, so a later handler
            // sees and can overwrite an earlier one's choice.
            this.Validating(this, ref cancel);
        }
        if (!cancel)
        {
            this.ResetTree();
            if (this.Validated != null)
            {
                this.Validated(this);
            }
        }
    }

    public override void Paint(System.Windows.Forms.PaintEventArgs e)
    {
        // Smoothing is set once on the shared Graphics, then sessions paint in list order, so
        // later sessions draw over earlier ones.
        e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;
        foreach (CaptureSession session in this.GetEntries())
        {
            session.Paint(e);
        }
    }

    public System.Drawing.Bitmap RenderBitmap()
    {
        System.Drawing.RectangleF bounds;
        bounds = this.GetBounds();
        System.Drawing.Bitmap bmp;
        // Size comes from truncating the bounds, e.g. 120.8 by 40.3 gives a 120 by 40 bitmap,
        // while the clip rectangle passed to Paint is rounded; a zero width or height makes the
        // Bitmap constructor throw.
        bmp = new System.Drawing.Bitmap((int)bounds.Width, (int)bounds.Height);
        System.Drawing.Graphics gfx;
        gfx = System.Drawing.Graphics.FromImage(bmp);
        this.Paint(new System.Windows.Forms.PaintEventArgs(gfx, System.Drawing.Rectangle.Round(bounds)));
        return bmp;
    }

    public void AddView(ChartPanel view)
    {
        this.Views.Add(view);
        // The panel gets this document as its root before the repaint request.
        view.SetChartRoot(this);
        this.InvalidateViews();
    }

    public void RemoveView(ChartPanel view)
    {
        // Removing a panel that is not in the list has no effect.
        bool b = this.Views.Remove(view);
    }

    public void ClearViews()
    {
        this.Views.Clear();
    }

    public void InvalidateViews()
    {
        foreach (ChartPanel view in this.Views)
        {
            view.Invalidate();
        }
    }

    public void InvalidateItem(Element2 item)
    {
        if (item == null)
        {
            return;
        }
        System.Drawing.Rectangle bounds;
        // Bounds are rounded, then grown by 5 on every side, e.g. (10, 10, 20, 20) becomes (5, 5,
        // 30, 30), so only that area of each view repaints.
        bounds = System.Drawing.Rectangle.Round(item.GetBounds());
        bounds.Inflate(5, 5);
        foreach (ChartPanel view in this.Views)
        {
            view.Invalidate(bounds);
        }
    }

    public ConfigElement CreateElement(string tagName)
    {
        ConfigElement element;
        element = null;
        // One tag name is matched as a string before the catalog lookup and yields a
        // CaptureSession.
        if (tagName == StringTable.ResolveString(-1508993540))
        {
            return new CaptureSession();
        }
        int id;
        id = ElementCatalog.GetId(tagName);
        // Only ids whose case constructs something yield an element; the other listed ids and
        // unknown ids return null, so callers must handle null.
        switch (id)
        {
        case 2:
            element = new CaptureView();
            break;
        case 6:
            element = new ShapeStyle();
            break;
        case 7:
            element = new GroupElement3();
            break;
        case 9:
            element = new LineElement2();
            break;
        case 14:
            element = new ImageElement2();
            break;
        case 16:
            element = new TextPathItem();
            break;
        case 17:
            element = new OutlineShape();
            break;
        case 19:
            element = new RoundedRectangle3();
            break;
        case 1:
            break;
        case 3:
            break;
        case 4:
            break;
        case 5:
            break;
        case 8:
            break;
        case 10:
            break;
        case 11:
            break;
        case 12:
            break;
        case 13:
            break;
        case 15:
            break;
        case 18:
            break;
        case 20:
            break;
        case 21:
            break;
        case 22:
            break;
        case 23:
            break;
        case 24:
            break;
        case 25:
            break;
        case 26:
            break;
        case 27:
            break;
        case 28:
            break;
        default:
            element = null;
            break;
        }
        return element;
    }

    public void AddEntry(string name)
    {
        CaptureSession session;
        // The session is appended as a child and not put into Entries here; GetEntries collects it
        // once the cache is marked stale.
        session = new CaptureSession(name);
        this.AppendChild(session);
    }

    public CaptureSession GetEntry(int index)
    {
        // Goes through GetEntries, so a stale cache is rebuilt first; an out-of-range index
        // throws.
        return this.GetEntries()[index];
    }

    public void SetEntryText(int index, string text)
    {
        // Reads Entries directly with no rebuild, so the index must be valid in the current cache.
        this.Entries[index].SetSourceName(text);
    }

    public Element2 HitTest(System.Drawing.PointF point)
    {
        return this.HitTestFrom(point, -1);
    }

    public Element2 HitTestFrom(System.Drawing.PointF point, int index)
    {
        // A concrete index tests only that session.
        if (index != -1)
        {
            return this.GetEntries()[index].HitTest(point);
        }
        // With -1 every session is tried from last to first, the reverse of Paint's order, so the
        // session drawn on top wins.
        for (int i = this.GetEntries().Count - 1; i >= 0; i--)
        {
            Element2 hit;
            hit = this.GetEntries()[i].HitTest(point);
            if (hit != null)
            {
                return hit;
            }
        }
        return null;
    }

    public string UniqueName(string name, string baseName)
    {
        // A non-null name not yet registered is returned as is; otherwise baseName plus the
        // counter is tried until free, e.g. counter 1 with "shape1" taken returns "shape2" and
        // leaves NameCounter at 3.
        if (name != null && this.FindTag(name) == null)
        {
            return name;
        }
        string candidate;
        do
        {
            candidate = baseName + (this.NameCounter++);
        }
        while (this.FindTag(candidate) != null);
        return candidate;
    }

    public void SetTag(ConfigElement element, string name)
    {
        int id;
        // The key is the catalog id of the name, so names with the same id share a slot; a null
        // element removes that slot.
        id = ElementCatalog.GetId(name);
        if (element != null)
        {
            this.Tags[id] = element;
            return;
        }
        this.Tags.Remove(id);
    }

    public ConfigElement FindTag(string name)
    {
        int id;
        id = ElementCatalog.GetId(name);
        // Returns null when no element is registered under the id.
        if (this.Tags.Contains(id))
        {
            return (ConfigElement)this.Tags[id];
        }
        return null;
    }

    protected override void ResetTreeCore()
    {
        // Clears names and cached sessions and marks the cache stale before the base reset runs.
        if (this.Tags != null)
        {
            this.Tags.Clear();
        }
        if (this.Entries != null)
        {
            this.Entries.Clear();
        }
        this.LayoutValid = false;
        base.ResetTreeCore();
        return;
    }

    protected override void RaiseAdded(ConfigElement parent, ConfigElement child)
    {
        // Any structural change makes the cached entries stale, so the next GetEntries rebuilds
        // them.
        this.LayoutValid = false;
        base.RaiseAdded(parent, child);
    }

    protected override void RaiseRemoved(ConfigElement parent, ConfigElement child)
    {
        this.LayoutValid = false;
        base.RaiseRemoved(parent, child);
    }

    protected override void RaiseMoved(ConfigElement child, ConfigElement oldParent, ConfigElement newParent)
    {
        this.LayoutValid = false;
        base.RaiseMoved(child, oldParent, newParent);
    }
}
