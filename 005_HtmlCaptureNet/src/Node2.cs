/*
 * Keeps an ordered tree of nodes that is loaded from XML elements, edited in place, and reports
 * each edit through callbacks. Children form a singly linked list from FirstChild through
 * NextSibling, and LastChild is kept so appends need no walk. A previous sibling is found by
 * scanning the parent's children, so removing or moving a child costs time in proportion to the
 * number of siblings. Loading creates children through the shared CaptureSurface and hands that
 * surface down to each one. Text works as a node name that SetText keeps unique by registering it
 * with the surface, and handler lists are swapped lock-free with CompareExchange.
 */
using System;
using System.Collections.Generic;
using System.Threading;

internal abstract class Node2
{
    /// <summary>
    /// Must be set before Load or a non-null SetText, and before any SetText on a node that already
    /// has Text, since those paths call into it; LoadChildren copies it to each child it creates.
    /// </summary>
    protected CaptureSurface Context;
    /// <summary>
    /// Only one forward link exists between siblings, so every previous-sibling lookup walks the
    /// parent's list from its first child.
    /// </summary>
    protected Node2 Parent;
    protected Node2 FirstChild;
    protected Node2 LastChild;
    protected Node2 NextSibling;
    /// <summary>
    /// Holds the node's name as registered in Context through SetNamedValue; assign it through
    /// SetText so that registration stays in step.
    /// </summary>
    protected string Text;
    /// <summary>
    /// Each of these is a multicast delegate, or null when it has no handlers, and is changed only
    /// through the Add and Remove methods below.
    /// </summary>
    private Node2ChangedCallback changed;
    private Node2ChildInsertedCallback childInserted;
    private Node2ChildRemovedCallback childRemoved;
    private Node2ChildMovedCallback childMoved;

    public abstract ElementKind2 GetNodeKind();
    protected Node2()
    {
    }
    /// <summary>
    /// The subtree is built first and the changed event is raised once at the end, so listeners see
    /// the node fully loaded.
    /// </summary>
    public void Load(System.Xml.XmlNode element)
    {
        this.LoadChildren(element);
        this.RaiseChanged();
    }
    public void LoadWithContext(System.Xml.XmlNode element, LoadContext2 context)
    {
        this.OnLoad(element, context);
    }
    public void LoadWithoutContext(System.Xml.XmlNode element)
    {
        this.LoadWithContext(element, 0);
    }
    public void Clear()
    {
        this.ClearChildren();
    }
    public void ReadAttribute(System.Xml.XmlAttribute attribute)
    {
        if (attribute == null)
        {
            return;
        }
        this.LoadAttribute(attribute.Name, attribute.Value);
    }
    /// <summary>
    /// An index of 0 from StringIndex means the name is not known, and the attribute is dropped;
    /// any other index goes to ApplyAttribute.
    /// </summary>
    public void LoadAttribute(string name, string value)
    {
        int i = StringIndex.GetIndex(name);
        if (i != 0)
        {
            this.ApplyAttribute(i, value);
        }
    }
    /// <summary>
    /// A null previous puts the child at the head of the list. The child must not already sit in
    /// another list, because only this list is relinked, and previous must be a child of this node.
    /// Example: with children A, B, InsertAfter(X, A) gives A, X, B; LastChild stays B because next
    /// is B, not null.
    /// </summary>
    public void InsertAfter(Node2 child, Node2 previous)
    {
        Node2 next;

        if (previous != null)
        {
            next = previous.NextSibling;
            previous.NextSibling = child;
        }
        else
        {
            next = this.FirstChild;
            this.FirstChild = child;
        }

        if (next == null)
        {
            this.LastChild = child;
        }

        child.Parent = this;
        child.NextSibling = next;
        this.RaiseChildInserted(child, previous);
    }
    public void AppendChild(Node2 child)
    {
        this.InsertAfter(child, this.LastChild);
    }
    /// <summary>
    /// child must belong to this node. Example: removing C from A, B, C finds previous B and next
    /// null, so B.NextSibling becomes null and LastChild becomes B. The old previous sibling goes
    /// to the event so listeners know where the child was.
    /// </summary>
    public Node2 RemoveChild(Node2 child)
    {
        Node2 previous = child.GetPreviousSibling();
        Node2 next = child.NextSibling;
        if (previous != null)
        {
            previous.NextSibling = next;
        }
        else
        {
            this.FirstChild = next;
        }

        if (next == null)
        {
            this.LastChild = previous;
        }

        child.NextSibling = null;
        child.Parent = null;
        this.RaiseChildRemoved(child, previous);
        return child;
    }
    /// <summary>
    /// Relinks a child within this same parent. Nothing happens and no event fires when child is
    /// previous or already follows it. Example: moving A after C in A, B, C unlinks A, so
    /// FirstChild becomes B; then C.NextSibling becomes A and A.NextSibling null, so LastChild
    /// becomes A. The result is B, C, A, with the event reporting (A, null, C).
    /// </summary>
    public void MoveAfter(Node2 child, Node2 previous)
    {
        if (child == previous)
        {
            return;
        }

        Node2 oldPrevious = child.GetPreviousSibling();
        if (oldPrevious == previous)
        {
            return;
        }

        Node2 next = child.GetNextSibling();
        if (oldPrevious != null)
        {
            oldPrevious.NextSibling = next;
        }
        else
        {
            this.FirstChild = next;
        }

        if (next == null)
        {
            this.LastChild = oldPrevious;
        }

        if (previous != null)
        {
            next = previous.GetNextSibling();
            previous.NextSibling = child;
        }
        else
        {
            next = this.FirstChild;
            this.FirstChild = child;
        }

        child.NextSibling = next;

        if (next == null)
        {
            this.LastChild = child;
        }

        this.RaiseChildMoved(child, oldPrevious, previous);
    }
    public void MoveTo(Node2 child, Node2 newParent)
    {
        // The child is unlinked first so that AppendChild sees it detached; this raises the
        // removed event here and the inserted event on newParent.
        Node2 removed = this.RemoveChild(child);
        newParent.AppendChild(child);
    }
    /// <summary>
    /// Reads one attribute of the element, then turns each element child into a node, skipping
    /// text, comments and other non-element nodes. An element with one particular name is renamed
    /// before creation when a certain attribute on it is non-empty. When CreateItem yields null,
    /// that element and its subtree are skipped. The child is linked first, so the inserted event
    /// fires before its content is loaded, and it gets Context before Load because its own
    /// LoadChildren calls CreateItem.
    /// </summary>
    protected virtual void LoadChildren(System.Xml.XmlNode element)
    {
        this.ReadAttribute(element.Attributes[StringTable.ResolveString(-1508993577)]);
        foreach (System.Xml.XmlNode node in element.ChildNodes)
        {
            if (node.NodeType == System.Xml.XmlNodeType.Element)
            {
                string name = node.Name;
                if (name == StringTable.ResolveString(-1508993570))
                {
                    System.Xml.XmlAttribute attr = node.Attributes[StringTable.ResolveString(-1508993594)];
                    if ((attr != null) && (attr.Value != string.Empty))
                    {
                        name = StringTable.ResolveString(-1508993540);
                    }
                }
                Node2 child = this.Context.CreateItem(name);
                if (child != null)
                {
                    this.AppendChild(child);
                    child.Context = this.Context;
                    child.Load(node);
                }
            }
        }
    }
    protected virtual void OnLoad(System.Xml.XmlNode element, LoadContext2 context)
    {
    }
    /// <summary>
    /// Clears the children depth first through a view, then resets this node's links and Text
    /// directly, so no insert, remove or changed event is raised. The finally block disposes the
    /// enumerator when it is disposable, as foreach would.
    /// </summary>
    protected virtual void ClearChildren()
    {
        SegmentEnumerator enumerator = this.GetChildren().CreateView();
        try
        {
            while (enumerator.MoveNext())
            {
                Node2 current = enumerator.GetCurrent();
                current.Clear();
            }
        }
        finally
        {
            IDisposable disposable = enumerator as IDisposable;
            if (disposable != null)
            {
                disposable.Dispose();
            }
        }

        this.Parent = null;
        this.FirstChild = null;
        this.LastChild = null;
        this.NextSibling = null;
        this.Text = null;
    }

    /// <summary>
    /// The base class reacts only to index 0x1d, which goes to SetText; other indexes do nothing
    /// here unless an override handles them.
    /// </summary>
    protected virtual void ApplyAttribute(int index, string value)
    {
        if (index == 0x1d)
        {
            this.SetText(value);
        }
    }
    /// <summary>
    /// With no handlers the field is null and nothing is called; these hooks are virtual so a
    /// subclass can add to them.
    /// </summary>
    protected virtual void RaiseChanged()
    {
        if (this.changed != null)
        {
            this.changed(this);
        }
    }
    protected virtual void RaiseChildInserted(Node2 child, Node2 previous)
    {
        if (this.childInserted != null)
        {
            this.childInserted(this, child, previous);
        }
    }
    protected virtual void RaiseChildRemoved(Node2 child, Node2 previous)
    {
        if (this.childRemoved != null)
        {
            this.childRemoved(this, child, previous);
        }
    }
    protected virtual void RaiseChildMoved(Node2 child, Node2 oldPrevious, Node2 newPrevious)
    {
        if (this.childMoved != null)
        {
            this.childMoved(this, child, oldPrevious, newPrevious);
        }
    }
    /// <summary>
    /// Kinds not listed give an empty string. Content and ContentEncoded share one string, the same
    /// element name that LoadChildren tests. SetText passes this string to MakeUniqueName when it
    /// renames a node.
    /// </summary>
    public string GetKindName()
    {
        string empty = string.Empty;
        ElementKind2 kind = this.GetNodeKind();

        switch (kind)
        {
            case ElementKind2.Html:
                {
                    empty = StringTable.ResolveString(-1508993568);
                    break;
                }
            case ElementKind2.Title:
                {
                    empty = StringTable.ResolveString(-1508993641);
                    break;
                }
            case ElementKind2.Head:
                {
                    empty = StringTable.ResolveString(-1508993640);
                    break;
                }
            case ElementKind2.Content:
            case ElementKind2.ContentEncoded:
                {
                    empty = StringTable.ResolveString(-1508993570);
                    break;
                }
            case ElementKind2.Body:
                {
                    empty = StringTable.ResolveString(-1508993650);
                    break;
                }
            case ElementKind2.Image:
                {
                    empty = StringTable.ResolveString(-1508993613);
                    break;
                }
            case ElementKind2.Div:
                {
                    empty = StringTable.ResolveString(-1508993628);
                    break;
                }
            case ElementKind2.Control:
                {
                    empty = StringTable.ResolveString(-1508993622);
                    break;
                }
            case ElementKind2.Span:
                {
                    empty = StringTable.ResolveString(-1508993701);
                    break;
                }
            case ElementKind2.Style:
                {
                    empty = StringTable.ResolveString(-1508993716);
                    break;
                }
        }

        return empty;
    }
    public ViewProvider GetChildren()
    {
        return new ViewProvider(this);
    }
    public Node2 GetParent()
    {
        return this.Parent;
    }
    public Node2 GetNextSibling()
    {
        return this.NextSibling;
    }
    /// <summary>
    /// Walks the parent's children and remembers the last one seen before reaching this node, so
    /// the first child gets null, as does a node with no parent.
    /// </summary>
    public Node2 GetPreviousSibling()
    {
        if (this.Parent == null)
        {
            return null;
        }

        Node2 ret = null;

        SegmentEnumerator enumerator = this.Parent.GetChildren().CreateView();
        try
        {
            while (enumerator.MoveNext())
            {
                Node2 current = enumerator.GetCurrent();
                if (current == this)
                {
                    break;
                }
                ret = current;
            }
        }
        finally
        {
            IDisposable disposable = enumerator as IDisposable;
            if (disposable != null)
            {
                disposable.Dispose();
            }
        }

        return ret;
    }
    public Node2 GetFirstChild()
    {
        return this.FirstChild;
    }
    public Node2 GetLastChild()
    {
        return this.LastChild;
    }
    public CaptureSurface GetContext()
    {
        return this.Context;
    }
    public void SetContext(CaptureSurface context)
    {
        this.Context = context;
    }
    public string GetText()
    {
        return this.Text;
    }
    /// <summary>
    /// Example: node A holds the name n and node B calls SetText(n). A is first renamed to a fresh
    /// name from MakeUniqueName, which raises A's own changed event. Then B's old name is
    /// unregistered and n is mapped to B. Passing null only unregisters the old name. Reassigning a
    /// node its own name skips the rename and registers the name again. The changed event fires in
    /// every case.
    /// </summary>
    public void SetText(string text)
    {
        if (text != null)
        {
            CaptureSurface document = this.Context;
            Node2 target = document.GetNamedValue(text);
            if ((target != null) && (target != this))
            {
                string name = document.MakeUniqueName(null, target.GetKindName());
                target.SetText(name);
            }
        }

        if (this.Text != null)
        {
            this.Context.SetNamedValue(null, this.Text);
        }

        if (text != null)
        {
            this.Text = text;
            this.Context.SetNamedValue(this, this.Text);
        }
        else
        {
            this.Text = null;
        }

        this.RaiseChanged();
    }
    /// <summary>
    /// Lock-free update: combine with the value last read, and retry if CompareExchange finds that
    /// another thread changed the field in between, so concurrent adds and removes do not lose
    /// handlers. The methods below follow the same pattern.
    /// </summary>
    public void AddChanged(Node2ChangedCallback handler)
    {
        Node2ChangedCallback current = this.changed;
        Node2ChangedCallback comparand;

        do
        {
            comparand = current;
            Node2ChangedCallback value = (Node2ChangedCallback)Delegate.Combine(comparand, handler);
            current = Interlocked.CompareExchange<Node2ChangedCallback>(ref this.changed, value, comparand);
        } while (current != comparand);
    }
    /// <summary>
    /// Delegate.Remove returns the list unchanged when the handler is not in it, so removing an
    /// unknown handler is harmless.
    /// </summary>
    public void RemoveChanged(Node2ChangedCallback handler)
    {
        Node2ChangedCallback current = this.changed;
        Node2ChangedCallback comparand;

        do
        {
            comparand = current;
            Node2ChangedCallback value = (Node2ChangedCallback)Delegate.Remove(comparand, handler);
            current = Interlocked.CompareExchange<Node2ChangedCallback>(ref this.changed, value, comparand);
        } while (current != comparand);
    }
    public void AddChildInserted(Node2ChildInsertedCallback handler)
    {
        Node2ChildInsertedCallback current = this.childInserted;
        Node2ChildInsertedCallback comparand;

        do
        {
            comparand = current;
            Node2ChildInsertedCallback value = (Node2ChildInsertedCallback)Delegate.Combine(comparand, handler);
            current = Interlocked.CompareExchange<Node2ChildInsertedCallback>(ref this.childInserted, value, comparand);
        } while (current != comparand);
    }
    public void RemoveChildInserted(Node2ChildInsertedCallback handler)
    {
        Node2ChildInsertedCallback current = this.childInserted;
        Node2ChildInsertedCallback comparand;

        do
        {
            comparand = current;
            Node2ChildInsertedCallback value = (Node2ChildInsertedCallback)Delegate.Remove(comparand, handler);
            current = Interlocked.CompareExchange<Node2ChildInsertedCallback>(ref this.childInserted, value, comparand);
        } while (current != comparand);
    }
    public void AddChildRemoved(Node2ChildRemovedCallback handler)
    {
        Node2ChildRemovedCallback current = this.childRemoved;
        Node2ChildRemovedCallback comparand;

        do
        {
            comparand = current;
            Node2ChildRemovedCallback value = (Node2ChildRemovedCallback)Delegate.Combine(comparand, handler);
            current = Interlocked.CompareExchange<Node2ChildRemovedCallback>(ref this.childRemoved, value, comparand);
        } while (current != comparand);
    }
    public void RemoveChildRemoved(Node2ChildRemovedCallback handler)
    {
        Node2ChildRemovedCallback current = this.childRemoved;
        Node2ChildRemovedCallback comparand;

        do
        {
            comparand = current;
            Node2ChildRemovedCallback value = (Node2ChildRemovedCallback)Delegate.Remove(comparand, handler);
            current = Interlocked.CompareExchange<Node2ChildRemovedCallback>(ref this.childRemoved, value, comparand);
        } while (current != comparand);
    }
    public void AddChildMoved(Node2ChildMovedCallback handler)
    {
        Node2ChildMovedCallback current = this.childMoved;
        Node2ChildMovedCallback comparand;

        do
        {
            comparand = current;
            Node2ChildMovedCallback value = (Node2ChildMovedCallback)Delegate.Combine(comparand, handler);
            current = Interlocked.CompareExchange<Node2ChildMovedCallback>(ref this.childMoved, value, comparand);
        } while (current != comparand);
    }
    public void RemoveChildMoved(Node2ChildMovedCallback handler)
    {
        Node2ChildMovedCallback current = this.childMoved;
        Node2ChildMovedCallback comparand;

        do
        {
            comparand = current;
            Node2ChildMovedCallback value = (Node2ChildMovedCallback)Delegate.Remove(comparand, handler);
            current = Interlocked.CompareExchange<Node2ChildMovedCallback>(ref this.childMoved, value, comparand);
        } while (current != comparand);
    }
}
