/*
 * Builds and edits a tree of document nodes loaded from XML. Each node keeps its children as a
 * singly linked list (FirstChild, LastChild and each child's Next), and each child's Previous
 * field points to its container rather than to a sibling. Loading walks the XML elements, asks the
 * owning PageCache to create a node for each element name, appends that node and recurses into it.
 * Insert, remove and move operations relink the list and notify subscribers through four callback
 * fields, which any thread can add to or remove from. A node's value is a name registered in the
 * owner's table, and assigning one keeps names unique across that owner.
 */
#pragma warning disable 1591

using System;
using System.Xml;
using System.Threading;

internal abstract class DocumentNode
{

    // MEMBER VARIABLES
    // =========================================

    protected PageCache Owner;

    /// <summary>
    /// Holds the container node, not the preceding sibling: InsertAfter sets it to the parent, and
    /// FindPrevious searches the container's children for the real sibling.
    /// </summary>
    protected DocumentNode Previous;
    protected DocumentNode FirstChild;
    protected DocumentNode LastChild;
    /// <summary>
    /// Next sibling in the same container; null for the last child, which LastChild must then
    /// reference.
    /// </summary>
    protected DocumentNode Next;

    /// <summary>
    /// Name registered with Owner through SetValue; null when the node is unnamed.
    /// </summary>
    protected string Text;

    /// <summary>
    /// Subscriber lists used by the Raise methods; each one is changed only through the
    /// compare-exchange loops in the Add and Remove methods below.
    /// </summary>
    private DocumentNodeChangedCallback changed;
    private DocumentNodeInsertedCallback inserted;
    private DocumentNodeRemovedCallback removed;
    private DocumentNodeMovedCallback moved;




    // ABSTRACT METHODS
    // =========================================

    public abstract ShapeKind GetKind();



    // CONSTRUCTORS
    // =========================================

    protected DocumentNode()
    {
    }



    // PUBLIC METHODS
    // =========================================

    public void Load(XmlNode n)
    {
        // Children and attributes are loaded before the changed callback fires, so subscribers see
        // the full subtree.
        LoadChildren(n);
        RaiseChanged();
    }

    public void Load(XmlNode n, LoadContext3 context)
    {
        // Only the virtual hook runs here; unlike the one-argument overload, no children are
        // loaded and no change is raised unless an override does it.
        OnLoad(n, context);
    }

    public void Load2(XmlNode n)
    {
        Load(n, default(LoadContext3));
    }

    public void Clear()
    {
        ClearNodes();
    }

    public void LoadAttribute(XmlAttribute xa)
    {
        if (xa == null)
        {
            return;
        }
        SetAttribute(xa.Name, xa.Value);
    }

    public void SetAttribute(string name, string text)
    {
        // Names that map to index 0 are ignored, so unknown attributes are dropped silently; any
        // other index goes to the virtual OnAttributeSet.
        int index = StringTable2.GetIndex(name);
        if (index == 0)
        {
            return;
        }
        OnAttributeSet(index, text);
    }

    public void InsertAfter(DocumentNode node, DocumentNode after)
    {
        DocumentNode next;
        // With after set, node goes right behind it; with after null, node becomes the first
        // child. For example, with children A,B and after=B, next is null, so B.Next=node and
        // LastChild=node.
        if (after != null)
        {
            next = after.Next;
            after.Next = node;
        }
        else
        {
            next = FirstChild;
            FirstChild = node;
        }
        if (next == null)
        {
            LastChild = node;
        }
        // The inserted node records this container, which Remove and FindPrevious rely on later.
        node.Previous = this;
        node.Next = next;
        RaiseInserted(node, after);
    }

    public void Append(DocumentNode node)
    {
        // Passing LastChild, which is null for an empty list, makes node the last child, or the
        // first and only child of an empty list.
        InsertAfter(node, LastChild);
    }

    public DocumentNode Remove(DocumentNode node)
    {
        // The list has no back links, so the sibling before node is found by scanning the
        // container's children; null means node is first.
        DocumentNode prev = node.FindPrevious();
        DocumentNode next = node.Next;
        if (prev != null)
        {
            prev.Next = next;
        }
        else
        {
            FirstChild = next;
        }
        // Removing the tail makes its predecessor the new tail; for a sole child, both FirstChild
        // and LastChild end up null.
        if (next == null)
        {
            LastChild = prev;
        }
        // Clearing the links lets the removed node be inserted elsewhere, as AppendTo does.
        node.Next = null;
        node.Previous = null;
        RaiseRemoved(node, prev);
        return node;
    }

    public void MoveAfter(DocumentNode node, DocumentNode after)
    {
        // Moving a node after itself, or after the node already before it, leaves the order
        // unchanged and raises no callback. A call with after=null on a node that is already first
        // also matches this case, because prev is null.
        if ((object)node == (object)after)
        {
            return;
        }
        DocumentNode prev = node.FindPrevious();
        if ((object)prev == (object)after)
        {
            return;
        }
        DocumentNode next = node.GetNext();
        // First unlink node as Remove does, but keep its Previous field, since it stays in the
        // same container.
        if (prev != null)
        {
            prev.Next = next;
        }
        else
        {
            FirstChild = next;
        }
        if (next == null)
        {
            LastChild = prev;
        }
        // Then relink node behind after, or at the head when after is null. For example, moving A
        // after C in A,B,C: prev=null, so FirstChild=B; then next=C.Next=null, C.Next=A and
        // LastChild=A, which gives B,C,A.
        if (after != null)
        {
            next = after.GetNext();
            after.Next = node;
        }
        else
        {
            next = FirstChild;
            FirstChild = node;
        }
        node.Next = next;
        if (next == null)
        {
            LastChild = node;
        }
        RaiseMoved(node, prev, after);
    }

    public void AppendTo(DocumentNode node, DocumentNode target)
    {
        // Remove updates this node's FirstChild and LastChild, so node must be a child of this
        // node; Append then gives it target as its container.
        Remove(node);
        target.Append(node);
    }


    protected virtual void LoadChildren(XmlNode n)
    {
        // The attribute named through the string table is applied first; a missing attribute
        // yields null, which LoadAttribute ignores.
        LoadAttribute(n.Attributes[StringTable.ResolveString(-1508993577)]);

        foreach (XmlNode xn in n.ChildNodes)
        {
            if (xn.NodeType == XmlNodeType.Element)
            {
                string s = xn.Name;
                // An element with this name and a non-empty value for this attribute is created
                // under a different type name instead.
                if (s == StringTable.ResolveString(-1508993570))
                {
                    XmlAttribute xa = xn.Attributes[StringTable.ResolveString(-1508993594)];
                    if (xa != null && xa.Value!=string.Empty)
                    {
                        s = StringTable.ResolveString(-1508993540);
                    }
                }

                // Element names the owner cannot create return null, and that element's whole
                // subtree is skipped; non-element XML nodes are skipped as well.
                DocumentNode cn = Owner.CreateByType(s);
                if (cn != null)
                {
                    // Owner is assigned before cn.Load because loading can reach SetValue, which
                    // queries Owner.
                    Append(cn);
                    cn.Owner = Owner;
                    cn.Load(xn);
                }
            }
        }
    }

    protected virtual void OnLoad(XmlNode n, LoadContext3 context)
    {
    }

    protected virtual void ClearNodes()
    {
        // Each child is cleared recursively before this node drops its own links and value.
        NodeCursor i = GetChildren().CreatePlan();
        try
        {
            while (i.MoveNext())
            {
                DocumentNode t = i.Current;
                t.Clear();
            }
        }
        finally
        {
            // The cursor is disposed only if it implements IDisposable, matching what foreach
            // does.
            IDisposable d = i as IDisposable;
            if ( d!=null)
            {
                d.Dispose();
            }
        }
        // Only links and Text are reset; Owner and the callback lists stay, and the name held in
        // Text is not released from the owner's table.
        Previous = null;
        FirstChild = null;
        LastChild = null;
        Next = null;
        Text = null;
    }

    protected virtual void OnAttributeSet(int index, string text)
    {
        switch(index)
        {
        // The base class handles only index 29; other indexes are ignored unless an override
        // handles them.
        case 29:
            SetValue(text);
            break;
        }		
    }

    protected virtual void RaiseChanged()
    {
        if (changed != null)
        {
            changed(this);
        }
    }

    protected virtual void RaiseInserted(DocumentNode node, DocumentNode after)
    {
        if (inserted != null)
        {
            inserted(this, node, after);
        }
    }

    protected virtual void RaiseRemoved(DocumentNode node, DocumentNode prev)
    {
        if (removed != null)
        {
            removed(this, node, prev);
        }
    }

    protected virtual void RaiseMoved(DocumentNode node, DocumentNode prev, DocumentNode after)
    {
        if (moved != null)
        {
            moved(this, node, prev, after);
        }
    }

    public string GetTypeName()
    {
        // Kinds not listed here return an empty string; Span and Paragraph share one name.
        string s = string.Empty;
        switch (GetKind())
        {
        case ShapeKind.Element:
            s = StringTable.ResolveString(-1508993568);
            break;
        case ShapeKind.Document:
            s = StringTable.ResolveString(-1508993641);
            break;
        case ShapeKind.Text:
            s = StringTable.ResolveString(-1508993640);
            break;
        case ShapeKind.Span:
        case ShapeKind.Paragraph:
            s = StringTable.ResolveString(-1508993570);
            break;
        case ShapeKind.LineBreak:
            s = StringTable.ResolveString(-1508993650);
            break;
        case ShapeKind.Link:
            s = StringTable.ResolveString(-1508993613);
            break;
        case ShapeKind.Image:
            s = StringTable.ResolveString(-1508993628);
            break;
        case ShapeKind.Form:
            s = StringTable.ResolveString(-1508993622);
            break;
        case ShapeKind.Input:
            s = StringTable.ResolveString(-1508993701);
            break;
        case ShapeKind.Button:
            s = StringTable.ResolveString(-1508993716);
            break;
        }

        return s;
    }

    public ContextProvider GetChildren()
    {
        return new ContextProvider(this);
    }

    public DocumentNode GetPrevious()
    {
        return Previous;
    }

    public DocumentNode GetNext()
    {
        return Next;
    }

    /// <summary>
    /// Returns null when there is no container or when this node is first; if this node is not
    /// among the container's children, the loop never breaks and the last child is returned.
    /// </summary>
    public DocumentNode FindPrevious()
    {
        if (Previous == null)
        {
            return null;
        }

        DocumentNode node = null;
        NodeCursor i = Previous.GetChildren().CreatePlan();
        try
        {
            while (i.MoveNext())
            {
                DocumentNode node2 = i.Current;
                if ((object)node2 == (object)this)
                {
                    break;
                }
                node = node2;
            }
        }
        finally
        {
            IDisposable d = i as IDisposable;
            if ( d!=null)
            {
                d.Dispose();
            }
        }
        return node;
    }

    public DocumentNode GetFirstChild()
    {
        return FirstChild;
    }

    public DocumentNode GetLastChild()
    {
        return LastChild;
    }

    public PageCache GetOwner()
    {
        return Owner;
    }

    public void SetOwner(PageCache owner)
    {
        Owner = owner;
    }

    public string GetValue()
    {
        return Text;
    }

    public void SetValue(string text)
    {
        if (text != null)
        {
            // If another node already holds this name, that node gets a fresh unique name based on
            // its type name. Its Text is assigned directly, so no callback fires for it, and the
            // SetEntry below maps the name to this node.
            DocumentNode existing = Owner.FindEntry(text);
            if (existing != null && (object)existing != (object)this)
            {
                string unique = Owner.MakeUniqueName(null, existing.GetTypeName());
                existing.Text = unique;
            }
        }

        // The old name is released before the new one is stored, so renaming a node from X to Y
        // leaves no entry for X.
        if (Text != null)
        {
            Owner.SetEntry(null, Text);
        }

        if (text != null)
        {
            Text = text;
            Owner.SetEntry(this, Text);
        }
        else
        {
            Text = null;
        }

        RaiseChanged();
    }

    /// <summary>
    /// Retry loop: combine the delegate with a snapshot of the field, then store the result only if
    /// the field still holds that snapshot. If another thread changed the field in the meantime,
    /// CompareExchange returns the newer value and the loop starts over. The other Add and Remove
    /// methods follow the same pattern.
    /// </summary>
    public void AddChanged(DocumentNodeChangedCallback d)
    {
        for (;;)
        {
            DocumentNodeChangedCallback z;

            DocumentNodeChangedCallback y = changed;

            z = y;
            y = (DocumentNodeChangedCallback)Delegate.Combine(y, d);

            y = Interlocked.CompareExchange(ref changed, y, z);
            if ((object)y != (object)z)
            {
                continue;
            }

            return;
        }
    }

    /// <summary>
    /// Delegate.Remove drops the last matching entry; removing a delegate that is not subscribed
    /// leaves the list as it was.
    /// </summary>
    public void RemoveChanged(DocumentNodeChangedCallback d)
    {
        for (;;)
        {
            DocumentNodeChangedCallback z;

            DocumentNodeChangedCallback y = changed;

            z = y;
            y = (DocumentNodeChangedCallback)Delegate.Remove(y, d);

            y = Interlocked.CompareExchange(ref changed, y, z);
            if ((object)y != (object)z)
            {
                continue;
            }

            return;
        }
    }

    public void AddInserted(DocumentNodeInsertedCallback d)
    {
        for (;;)
        {
            DocumentNodeInsertedCallback z;

            DocumentNodeInsertedCallback y = inserted;

            z = y;
            y = (DocumentNodeInsertedCallback)Delegate.Combine(y, d);

            y = Interlocked.CompareExchange(ref inserted, y, z);
            if ((object)y != (object)z)
            {
                continue;
            }

            return;
        }
    }

    public void RemoveInserted(DocumentNodeInsertedCallback d)
    {
        for (;;)
        {
            DocumentNodeInsertedCallback z;

            DocumentNodeInsertedCallback y = inserted;

            z = y;
            y = (DocumentNodeInsertedCallback)Delegate.Remove(y, d);

            y = Interlocked.CompareExchange(ref inserted, y, z);
            if ((object)y != (object)z)
            {
                continue;
            }

            return;
        }
    }

    public void AddRemoved(DocumentNodeRemovedCallback d)
    {
        for (;;)
        {
            DocumentNodeRemovedCallback z;

            DocumentNodeRemovedCallback y = removed;

            z = y;
            y = (DocumentNodeRemovedCallback)Delegate.Combine(y, d);

            y = Interlocked.CompareExchange(ref removed, y, z);
            if ((object)y != (object)z)
            {
                continue;
            }

            return;
        }
    }

    public void RemoveRemoved(DocumentNodeRemovedCallback d)
    {
        for (;;)
        {
            DocumentNodeRemovedCallback z;

            DocumentNodeRemovedCallback y = removed;

            z = y;
            y = (DocumentNodeRemovedCallback)Delegate.Remove(y, d);

            y = Interlocked.CompareExchange(ref removed, y, z);
            if ((object)y != (object)z)
            {
                continue;
            }

            return;
        }
    }

    public void AddMoved(DocumentNodeMovedCallback d)
    {
        for (;;)
        {
            DocumentNodeMovedCallback z;

            DocumentNodeMovedCallback y = moved;

            z = y;
            y = (DocumentNodeMovedCallback)Delegate.Combine(y, d);

            y = Interlocked.CompareExchange(ref moved, y, z);
            if ((object)y != (object)z)
            {
                continue;
            }

            return;
        }
    }

    public void RemoveMoved(DocumentNodeMovedCallback d)
    {
        for (;;)
        {
            DocumentNodeMovedCallback z;

            DocumentNodeMovedCallback y = moved;

            z = y;
            y = (DocumentNodeMovedCallback)Delegate.Remove(y, d);

            y = Interlocked.CompareExchange(ref moved, y, z);
            if ((object)y != (object)z)
            {
                continue;
            }

            return;
        }
    }

}

#pragma warning restore 1591
