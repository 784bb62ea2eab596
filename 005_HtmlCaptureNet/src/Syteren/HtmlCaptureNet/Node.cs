/*
 * Forms the base of the document tree. Each node keeps its children as a singly linked list
 * through FirstChild, LastChild and NextSibling, with a Parent back-reference, and finds a
 * previous sibling by walking the parent's children. InsertChild, RemoveChild and MoveChild rewire
 * those links and then raise the matching callback, and AppendChild and ReparentChild are built
 * from them. Load walks an XML element: the base loader applies one attribute through the name-id
 * registry, asks the owning SceneView to create a node for each child element, and loads that node
 * recursively. A node's Value acts as its name within the owner, and SetValue keeps it unique
 * there, so Owner must be set before a node is loaded or named.
 */
using System;
using System.Xml;
using Syteren.HtmlCaptureNet;

namespace Syteren.HtmlCaptureNet
{
    /// <summary>
    /// 文書ツリーのノードの基底クラスです。
    /// Base class of the nodes of the document tree.
    /// </summary>
    internal abstract class Node
    {
        #region fields
            /// <summary>
            /// The scene that builds child items and looks up and records names. LoadChildNodes and
            /// SetValue call it directly, so it must be assigned before either runs.
            /// </summary>
            protected Syteren.HtmlCaptureNet.SceneView Owner;
            protected Node Parent;
            /// <summary>
            /// Children form a singly linked list from FirstChild through NextSibling, and
            /// LastChild gives AppendChild direct access to the tail. There is no previous link,
            /// which is why GetPreviousSibling walks the list.
            /// </summary>
            protected Node FirstChild;
            protected Node LastChild;
            protected Node NextSibling;
            /// <summary>
            /// The node's name, kept unique within Owner by SetValue; null means the node is
            /// unnamed.
            /// </summary>
            protected string Value;
            /// <summary>
            /// Each callback field holds a combined delegate list. It is changed only through the
            /// Add and Remove accessors below and is read once each time a callback is raised.
            /// </summary>
            private NodeValueChangedCallback valueChanged;
            private NodeChildInsertedCallback childInserted;
            private NodeChildRemovedCallback childRemoved;
            private NodeChildMovedCallback childMoved;
        #endregion fields

        #region public abstract methods
            /// <summary>
            /// ノードの種類を取得します。
            /// The kind of the node will be acquired.
            /// </summary>
            public abstract ShapeKind2 GetKind();
        #endregion public abstract methods

        #region public methods
            /// <summary>
            /// Xmlから情報を取得します。
            /// Information will be acquired from XML.
            /// </summary>
            public void Load(System.Xml.XmlNode node)
            {
                // Children and attributes are read first, and then a single value-changed
                // notification is raised for the loaded node, even if no value was read.
                LoadChildNodes(node);
                OnValueChanged();
            }

            /// <summary>
            /// Xmlから情報を取得します。
            /// Information will be acquired from XML.
            /// </summary>
            public void LoadWithContext(System.Xml.XmlNode node, Syteren.HtmlCaptureNet.LoadContext context)
            {
                // The base OnLoad does nothing, so this entry point has an effect only in
                // subclasses that override it. It does not go through LoadChildNodes.
                OnLoad(node, context);
            }

            /// <summary>
            /// Xmlから情報を取得します。
            /// Information will be acquired from XML.
            /// </summary>
            public void LoadWithoutContext(System.Xml.XmlNode node)
            {
                // Passes a null context, so overrides of OnLoad must accept null.
                LoadWithContext(node, null);
            }

            /// <summary>
            /// Clears recursively through ClearChildren, so a subclass that overrides ClearChildren
            /// changes what this does.
            /// </summary>
            public void Clear()
            {
                ClearChildren();
            }

            /// <summary>
            /// 属性の名前と値から値を設定します。
            /// A value will be set from the name and the value of the attribute.
            /// </summary>
            public void LoadAttribute(System.Xml.XmlAttribute attribute)
            {
                // XmlAttributeCollection's string indexer returns null for an absent name, so a
                // missing attribute arrives here as null and is ignored.
                if (attribute != null)
                {
                    SetAttribute(attribute.Name, attribute.Value);
                }
            }

            /// <summary>
            /// 属性の名前と値から値を設定します。
            /// A value will be set from the name and the value of an attribute.
            /// </summary>
            public void SetAttribute(string name, string value)
            {
                // GetId registers an unknown name instead of rejecting it, so any non-null name
                // reaches ApplyAttribute with a non-zero id; only a null name gives 0 and is
                // skipped. Each new attribute name therefore adds an entry to the registry.
                int id = Syteren.HtmlCaptureNet.NameRegistry.GetId(name);
                if (id != 0)
                {
                    ApplyAttribute(id, value);
                }
            }

            /// <summary>
            /// 子ノードを指定ノードの後に挿入します。指定ノードがない場合は先頭に挿入します。
            /// </summary>
            public void InsertChild(Node child, Node after)
            {
                // The child is linked in without being detached from any earlier parent, so
                // callers must pass a node that is not in another list. ReparentChild removes it
                // first for this reason.
                Node next;
                if (after == null)
                {
                    // Inserting at the front: for example, children A, B and InsertChild(C, null)
                    // give C, A, B, with C as the first child.
                    next = this.FirstChild;
                    this.FirstChild = child;
                }
                else
                {
                    next = after.NextSibling;
                    after.NextSibling = child;
                }
                // When the new node has no successor it becomes the tail. For example, an empty
                // parent gets C as both first and last child, and InsertChild(C, B) on A, B makes
                // C the last child.
                if (next == null)
                {
                    this.LastChild = child;
                }
                child.Parent = this;
                child.NextSibling = next;
                // The callback runs after all links are set, so handlers see the final order;
                // after is null for an insert at the front.
                this.OnChildInserted(child, after);
            }

            /// <summary>
            /// 子ノードを後方に追加します。
            /// </summary>
            public void AppendChild(Node child)
            {
                // LastChild is null on an empty parent, and InsertChild treats null as inserting
                // at the front, so the first append also sets FirstChild.
                this.InsertChild(child, this.LastChild);
            }

            /// <summary>
            /// 子ノードを削除します。
            /// </summary>
            public Node RemoveChild(Node child)
            {
                // Finding the predecessor scans the children of the child's own parent, so the
                // child is expected to belong to this node and the cost grows with the number of
                // siblings.
                Node previous = child.GetPreviousSibling();
                Node next = child.NextSibling;
                if (previous != null)
                {
                    previous.NextSibling = next;
                }
                else
                {
                    // Removing the first child moves FirstChild forward; removing the only child
                    // leaves both FirstChild and LastChild null.
                    this.FirstChild = next;
                }
                // Example: removing C from A, B, C gives previous B and next null, so
                // B.NextSibling becomes null and B becomes LastChild.
                if (next == null)
                {
                    this.LastChild = previous;
                }
                // The detached child keeps its own children and Value. Only its links into this
                // list are cut, and then the handlers receive it together with its former
                // predecessor.
                child.NextSibling = null;
                child.Parent = null;
                this.OnChildRemoved(child, previous);
                return child;
            }

            /// <summary>
            /// 子ノードを指定ノードの後に移動します。指定ノードがない場合は先頭に移動します。
            /// </summary>
            public void MoveChild(Node child, Node after)
            {
                // Moving a node after itself, or after the node already in front of it, would
                // leave the order unchanged, so both cases return without raising a callback. When
                // after is null and the child is already first, previous is also null and the
                // second check returns.
                if (child == after)
                {
                    return;
                }
                Node previous = child.GetPreviousSibling();
                if (previous == after)
                {
                    return;
                }
                // The move unlinks the child first and then reinserts it, the same steps as
                // RemoveChild and InsertChild but without touching Parent.
                Node next = child.GetNextSibling();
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
                if (after != null)
                {
                    // The child was unlinked above, so the successor of after read here is never
                    // the child itself.
                    next = after.GetNextSibling();
                    after.NextSibling = child;
                }
                else
                {
                    // Example: MoveChild(C, null) on A, B, C unlinks C, which makes B last, and
                    // then puts C in front, giving C, A, B.
                    next = this.FirstChild;
                    this.FirstChild = child;
                }
                child.NextSibling = next;
                if (next == null)
                {
                    this.LastChild = child;
                }
                // Handlers get both the predecessor before the move and the node the child now
                // follows, which is enough to replay the move.
                this.OnChildMoved(child, previous, after);
            }

            /// <summary>
            /// 子ノードを別の親ノードの後方に移動します。
            /// </summary>
            public void ReparentChild(Node child, Node newParent)
            {
                // Detaching raises the removed callback on this node, and appending then raises
                // the inserted callback on newParent, in that order.
                newParent.AppendChild(this.RemoveChild(child));
            }
        #endregion public methods

        #region protected methods
            /// <summary>
            /// Xmlから情報を取得します。
            /// Information will be acquired from XML.
            /// </summary>
            protected virtual void LoadChildNodes(System.Xml.XmlNode node)
            {
                // Reads one attribute of the element itself, named by the same table key that
                // NameRegistry registers in its call numbered 29, the number ApplyAttribute
                // handles. An absent attribute yields null and is skipped by LoadAttribute.
                this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993577)]);
                foreach (System.Xml.XmlNode childNode in node.ChildNodes)
                {
                    // Text, comments and other non-element children are skipped.
                    if (childNode.NodeType == System.Xml.XmlNodeType.Element)
                    {
                        string name = childNode.Name;
                        // An element with this name is passed to CreateItem under a different name
                        // when it carries a non-empty attribute whose key NameRegistry registers
                        // in its call numbered 32. Without that attribute, or with it empty, the
                        // element name is used as it is.
                        if (name == StringTable.ResolveString(-1508993570))
                        {
                            System.Xml.XmlAttribute keyAttribute = childNode.Attributes[StringTable.ResolveString(-1508993594)];
                            if (keyAttribute != null && keyAttribute.Value != string.Empty)
                            {
                                name = StringTable.ResolveString(-1508993540);
                            }
                        }
                        // CreateItem may return null for names it does not handle, and such
                        // elements and everything below them are skipped.
                        Node item = this.Owner.CreateItem(name);
                        if (item != null)
                        {
                            // The child is linked before it gets its owner and loads, so the
                            // inserted callback sees it unloaded. Owner must be set before Load,
                            // because the child's own loading calls Owner.CreateItem and SetValue
                            // uses Owner as well.
                            this.AppendChild(item);
                            item.Owner = this.Owner;
                            item.Load(childNode);
                        }
                    }
                }
            }

            protected virtual void OnLoad(System.Xml.XmlNode node, LoadContext context)
            {
            }

            /// <summary>
            /// 子ノードとリンクを解放します。
            /// The child nodes and the links will be released.
            /// </summary>
            protected virtual void ClearChildren()
            {
                // Each child is cleared in turn, which recursively empties the whole subtree below
                // this node.
                ItemCursor2 cursor = this.GetChildren().CreateView();
                try
                {
                    while (cursor.Advance())
                    {
                        Node child = cursor.GetCurrent();
                        child.Clear();
                    }
                }
                finally
                {
                    // The cursor is disposed only if its type implements IDisposable, as a foreach
                    // loop would do.
                    System.IDisposable disposable = cursor as System.IDisposable;
                    if (disposable != null)
                    {
                        disposable.Dispose();
                    }
                }
                // Only this node's own fields are reset. Value is dropped directly rather than
                // through SetValue, so Owner.RegisterItem is not called and no value-changed
                // callback runs.
                this.Parent = null;
                this.FirstChild = null;
                this.LastChild = null;
                this.NextSibling = null;
                this.Value = null;
            }

            /// <summary>
            /// 属性から情報を取得します。
            /// Information will be acquired from attributes.
            /// </summary>
            protected virtual void ApplyAttribute(int id, string value)
            {
                // The base class reacts only to id 29, taking the value as the node's name.
                // Subclasses override this to handle other ids, and any other id is ignored here.
                switch (id)
                {
                    case 29:
                        this.SetValue(value);
                        break;
                }
            }

            /// <summary>
            /// The delegate field is copied into a local before the null check, so a handler
            /// removed concurrently cannot turn the field null between the check and the call. The
            /// other three raisers follow the same pattern.
            /// </summary>
            protected virtual void OnValueChanged()
            {
                NodeValueChangedCallback handler = this.valueChanged;
                if (handler != null)
                {
                    handler.Invoke(this);
                }
            }

            /// <summary>
            /// Reports an insertion together with the node the child now follows, which is null for
            /// the front.
            /// </summary>
            protected virtual void OnChildInserted(Node child, Node after)
            {
                NodeChildInsertedCallback handler = this.childInserted;
                if (handler != null)
                {
                    handler.Invoke(this, child, after);
                }
            }

            /// <summary>
            /// Reports a removal together with the child's former predecessor, which is null if the
            /// child was first.
            /// </summary>
            protected virtual void OnChildRemoved(Node child, Node previous)
            {
                NodeChildRemovedCallback handler = this.childRemoved;
                if (handler != null)
                {
                    handler.Invoke(this, child, previous);
                }
            }

            /// <summary>
            /// Reports the predecessor before the move and the node the child now follows; either
            /// can be null for the front.
            /// </summary>
            protected virtual void OnChildMoved(Node child, Node previous, Node after)
            {
                NodeChildMovedCallback handler = this.childMoved;
                if (handler != null)
                {
                    handler.Invoke(this, child, previous, after);
                }
            }
        #endregion protected methods

        #region public accessors
            /// <summary>
            /// ノードの種類名を取得します。
            /// The name of the kind of the node will be acquired.
            /// </summary>
            public string GetKindName()
            {
                // Kinds not listed keep the empty-string default. ObjectNode and IndexNode share
                // one name, the same key that LoadChildNodes compares element names against.
                string name = string.Empty;
                switch (this.GetKind())
                {
                    case Syteren.HtmlCaptureNet.ShapeKind2.Channel:
                        name = StringTable.ResolveString(-1508993568);
                        break;
                    case Syteren.HtmlCaptureNet.ShapeKind2.Url:
                        name = StringTable.ResolveString(-1508993641);
                        break;
                    case Syteren.HtmlCaptureNet.ShapeKind2.Request:
                        name = StringTable.ResolveString(-1508993640);
                        break;
                    case Syteren.HtmlCaptureNet.ShapeKind2.ObjectNode:
                    case Syteren.HtmlCaptureNet.ShapeKind2.IndexNode:
                        name = StringTable.ResolveString(-1508993570);
                        break;
                    case Syteren.HtmlCaptureNet.ShapeKind2.Window:
                        name = StringTable.ResolveString(-1508993650);
                        break;
                    case Syteren.HtmlCaptureNet.ShapeKind2.Text:
                        name = StringTable.ResolveString(-1508993613);
                        break;
                    case Syteren.HtmlCaptureNet.ShapeKind2.Property:
                        name = StringTable.ResolveString(-1508993628);
                        break;
                    case Syteren.HtmlCaptureNet.ShapeKind2.Method:
                        name = StringTable.ResolveString(-1508993622);
                        break;
                    case Syteren.HtmlCaptureNet.ShapeKind2.Response:
                        name = StringTable.ResolveString(-1508993701);
                        break;
                    case Syteren.HtmlCaptureNet.ShapeKind2.Comment:
                        name = StringTable.ResolveString(-1508993716);
                        break;
                }
                return name;
            }

            /// <summary>
            /// A new ViewFactory is made on each call; it is the entry point for iterating children
            /// through CreateView cursors.
            /// </summary>
            public Syteren.HtmlCaptureNet.ViewFactory GetChildren()
            {
                return new Syteren.HtmlCaptureNet.ViewFactory(this);
            }

            public Syteren.HtmlCaptureNet.Node GetParent()
            {
                return this.Parent;
            }

            public Syteren.HtmlCaptureNet.Node GetNextSibling()
            {
                return this.NextSibling;
            }

            public Syteren.HtmlCaptureNet.Node GetPreviousSibling()
            {
                // A node without a parent has no siblings, so null is returned without scanning.
                if (this.Parent == null)
                {
                    return null;
                }
                Node previous = null;
                // Walks the parent's children from the front until it reaches this node. The last
                // node seen before it is the result, or null if this node is first, and the cost
                // grows with the number of earlier siblings.
                ItemCursor2 cursor = this.Parent.GetChildren().CreateView();
                try
                {
                    while (cursor.Advance())
                    {
                        Node current = cursor.GetCurrent();
                        if (current == this)
                        {
                            break;
                        }
                        previous = current;
                    }
                }
                finally
                {
                    System.IDisposable disposable = cursor as System.IDisposable;
                    if (disposable != null)
                    {
                        disposable.Dispose();
                    }
                }
                return previous;
            }

            public Syteren.HtmlCaptureNet.Node GetFirstChild()
            {
                return this.FirstChild;
            }

            public Syteren.HtmlCaptureNet.Node GetLastChild()
            {
                return this.LastChild;
            }

            public Syteren.HtmlCaptureNet.SceneView GetOwner()
            {
                return this.Owner;
            }

            /// <summary>
            /// Sets only this node's owner and leaves its children unchanged; LoadChildNodes
            /// assigns the owner of each child it creates.
            /// </summary>
            public void SetOwner(Syteren.HtmlCaptureNet.SceneView owner)
            {
                this.Owner = owner;
            }

            public string GetValue()
            {
                return this.Value;
            }

            public void SetValue(string value)
            {
                // Names are kept unique within the owner. If another node already has this name,
                // that node is renamed to a fresh name made from its kind, registered as its own.
                if (value != null)
                {
                    // The collision check runs before this node's old name is released. The
                    // renamed node goes through SetValue itself, so its new name is registered and
                    // its own value-changed callback fires.
                    Syteren.HtmlCaptureNet.Node existing = this.Owner.FindItem(value);
                    if (existing != null && existing != this)
                    {
                        string uniqueName = this.Owner.MakeUniqueName(null, existing.GetKindName());
                        existing.SetValue(uniqueName);
                    }
                }
                if (this.Value != null)
                {
                    // The old name is registered with a null item before the new name is recorded.
                    this.Owner.RegisterItem(null, this.Value);
                }
                if (value != null)
                {
                    this.Value = value;
                    this.Owner.RegisterItem(this, this.Value);
                }
                else
                {
                    this.Value = null;
                }
                // The callback fires on every call, even when the value is unchanged or cleared.
                this.OnValueChanged();
            }

            /// <summary>
            /// Subscribes without a lock: the combined list is installed only if the field still
            /// holds the list it was built from. Otherwise CompareExchange returns the newer list
            /// and the loop retries, so concurrent subscriptions are not lost. Delegate.Combine
            /// with a null field yields just the handler.
            /// </summary>
            public void AddValueChanged(NodeValueChangedCallback handler)
            {
                NodeValueChangedCallback current, original;
                current = this.valueChanged;
                do
                {
                    original = current;
                    NodeValueChangedCallback combined = (NodeValueChangedCallback)System.Delegate.Combine(original, handler);
                    current = System.Threading.Interlocked.CompareExchange<NodeValueChangedCallback>(ref this.valueChanged, combined, original);
                } while (current != original);
            }

            /// <summary>
            /// Uses the same retry loop. Delegate.Remove drops the last occurrence of the handler
            /// and leaves the list unchanged if the handler is absent, and removing the only
            /// handler leaves null.
            /// </summary>
            public void RemoveValueChanged(NodeValueChangedCallback handler)
            {
                NodeValueChangedCallback current, original;
                current = this.valueChanged;
                do
                {
                    original = current;
                    NodeValueChangedCallback remaining = (NodeValueChangedCallback)System.Delegate.Remove(original, handler);
                    current = System.Threading.Interlocked.CompareExchange<NodeValueChangedCallback>(ref this.valueChanged, remaining, original);
                } while (current != original);
            }

            /// <summary>
            /// Uses the same compare-and-swap loop as AddValueChanged, here for insertion
            /// callbacks.
            /// </summary>
            public void AddChildInserted(NodeChildInsertedCallback handler)
            {
                NodeChildInsertedCallback current, original;
                current = this.childInserted;
                do
                {
                    original = current;
                    NodeChildInsertedCallback combined = (NodeChildInsertedCallback)System.Delegate.Combine(original, handler);
                    current = System.Threading.Interlocked.CompareExchange<NodeChildInsertedCallback>(ref this.childInserted, combined, original);
                } while (current != original);
            }

            /// <summary>
            /// Uses the same compare-and-swap loop as RemoveValueChanged, here for insertion
            /// callbacks.
            /// </summary>
            public void RemoveChildInserted(NodeChildInsertedCallback handler)
            {
                NodeChildInsertedCallback current, original;
                current = this.childInserted;
                do
                {
                    original = current;
                    NodeChildInsertedCallback remaining = (NodeChildInsertedCallback)System.Delegate.Remove(original, handler);
                    current = System.Threading.Interlocked.CompareExchange<NodeChildInsertedCallback>(ref this.childInserted, remaining, original);
                } while (current != original);
            }

            /// <summary>
            /// Uses the same compare-and-swap loop, here for removal callbacks.
            /// </summary>
            public void AddChildRemoved(NodeChildRemovedCallback handler)
            {
                NodeChildRemovedCallback current, original;
                current = this.childRemoved;
                do
                {
                    original = current;
                    NodeChildRemovedCallback combined = (NodeChildRemovedCallback)System.Delegate.Combine(original, handler);
                    current = System.Threading.Interlocked.CompareExchange<NodeChildRemovedCallback>(ref this.childRemoved, combined, original);
                } while (current != original);
            }

            /// <summary>
            /// Uses the same compare-and-swap loop, here for removal callbacks.
            /// </summary>
            public void RemoveChildRemoved(NodeChildRemovedCallback handler)
            {
                NodeChildRemovedCallback current, original;
                current = this.childRemoved;
                do
                {
                    original = current;
                    NodeChildRemovedCallback remaining = (NodeChildRemovedCallback)System.Delegate.Remove(original, handler);
                    current = System.Threading.Interlocked.CompareExchange<NodeChildRemovedCallback>(ref this.childRemoved, remaining, original);
                } while (current != original);
            }

            /// <summary>
            /// Uses the same compare-and-swap loop, here for move callbacks.
            /// </summary>
            public void AddChildMoved(NodeChildMovedCallback handler)
            {
                NodeChildMovedCallback current, original;
                current = this.childMoved;
                do
                {
                    original = current;
                    NodeChildMovedCallback combined = (NodeChildMovedCallback)System.Delegate.Combine(original, handler);
                    current = System.Threading.Interlocked.CompareExchange<NodeChildMovedCallback>(ref this.childMoved, combined, original);
                } while (current != original);
            }

            /// <summary>
            /// Uses the same compare-and-swap loop, here for move callbacks.
            /// </summary>
            public void RemoveChildMoved(NodeChildMovedCallback handler)
            {
                NodeChildMovedCallback current, original;
                current = this.childMoved;
                do
                {
                    original = current;
                    NodeChildMovedCallback remaining = (NodeChildMovedCallback)System.Delegate.Remove(original, handler);
                    current = System.Threading.Interlocked.CompareExchange<NodeChildMovedCallback>(ref this.childMoved, remaining, original);
                } while (current != original);
            }
        #endregion public accessors
    }
}
