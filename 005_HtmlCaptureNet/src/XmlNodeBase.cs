/*
 * Base for nodes of a tree loaded from XML, where each parent keeps its children as a singly
 * linked list with first, last and next-sibling links. Loading starts at LoadXml: LoadChildren
 * reads an attribute and the child elements, asks the owning Diagram to create a node for each
 * element, and recurses into it. Attribute names become integer indices for ApplyValue, which in
 * this base class only sets the text that the Owner indexes by name. Insert, remove and move keep
 * the links consistent and report each change through optional callbacks, whose lists are updated
 * atomically.
 */
using System;
using System.Threading;
using System.Xml;

internal abstract class XmlNodeBase
{
protected Diagram Owner;
protected XmlNodeBase Parent;
/// <summary>
/// There are no back links, so a previous sibling can only be found by scanning from FirstChild.
/// </summary>
protected XmlNodeBase FirstChild;
protected XmlNodeBase LastChild;
protected XmlNodeBase NextSibling;
protected string text;
private XmlNodeBaseChangedCallback changed;
private XmlNodeBaseChildAddedCallback childAdded;
private XmlNodeBaseChildRemovedCallback childRemoved;
private XmlNodeBaseChildMovedCallback childMoved;
public abstract ElementKind3 GetKind();
protected XmlNodeBase()
{
}
/// <summary>
/// Children and attributes are loaded before the single change notification, so listeners see the
/// fully loaded node.
/// </summary>
public void LoadXml(System.Xml.XmlNode e)
{
LoadChildren(e);
OnChanged();
}
public void LoadXmlWith(System.Xml.XmlNode e, LoadContext4 m)
{
OnLoadNode(e, m);
}
public void LoadXmlNode(System.Xml.XmlNode e)
{
LoadXmlWith(e, default(LoadContext4));
}
public void ClearTree()
{
ClearChildren();
}
public void LoadAttribute(System.Xml.XmlAttribute e)
{
if (e == null)
return;
SetNamedAttribute(e.Name, e.Value);
}
public void SetNamedAttribute(string e, string m)
{
int v;
v = StringTable3.GetIndex(e);
// Index 0 means the table does not know the attribute name, and such attributes are ignored.
if (v == 0)
return;
ApplyValue(v, m);
}
/// <summary>
/// The child e is linked in right after m, or at the front when m is null, and becomes LastChild
/// when nothing follows it; AppendChild relies on this by passing LastChild.
/// </summary>
public void InsertChildBefore(XmlNodeBase e, XmlNodeBase m)
{
XmlNodeBase v;
if (m == null)
{
v = FirstChild;
FirstChild = e;
}
else
{
v = m.NextSibling;
m.NextSibling = e;
}
if (v == null)
LastChild = e;
e.Parent = this;
e.NextSibling = v;
OnChildAdded(e, m);
}
public void AppendChild(XmlNodeBase e)
{
InsertChildBefore(e, LastChild);
}
public XmlNodeBase RemoveChild(XmlNodeBase e)
{
XmlNodeBase m;
m = e.GetPreviousSibling();
XmlNodeBase v;
v = e.NextSibling;
if (m != null)
m.NextSibling = v;
else
FirstChild = v;
if (v == null)
LastChild = m;
e.NextSibling = null;
e.Parent = null;
OnChildRemoved(e, m);
return e;
}
public void MoveChild(XmlNodeBase e, XmlNodeBase m)
{
// The child e is moved to directly after m, or to the front when m is null; the early returns skip
// moves that would leave the order unchanged, including when m already precedes e.
if (((object)e) == ((object)m))
return;
XmlNodeBase v = e.GetPreviousSibling();
if (((object)v) == ((object)m))
return;
XmlNodeBase x = e.GetNextSibling();
if (v != null)
v.NextSibling = x;
else
FirstChild = x;
if (x == null)
LastChild = v;
if (m != null)
{
x = m.GetNextSibling();
m.NextSibling = e;
}
else
{
x = FirstChild;
FirstChild = e;
}
e.NextSibling = x;
if (x == null)
LastChild = e;
OnChildMoved(e, v, m);
}
public void ReparentChild(XmlNodeBase e, XmlNodeBase m)
{
RemoveChild(e);
m.AppendChild(e);
}
protected virtual void LoadChildren(System.Xml.XmlNode e)
{
LoadAttribute(e.Attributes[StringTable.ResolveString(-1508993577)]);
string v;
System.Xml.XmlAttribute x;
XmlNodeBase y;
foreach (System.Xml.XmlNode m in e.ChildNodes)
{
if (m.NodeType == System.Xml.XmlNodeType.Element)
{
v= m.Name;
// Elements with this name and a non-empty value for the looked-up attribute are created under a
// different type name.
if (v == StringTable.ResolveString(-1508993570))
{
x= m.Attributes[StringTable.ResolveString(-1508993594)];
if (x != null && x.Value != string.Empty)
v= StringTable.ResolveString(-1508993540);
}
y= Owner.CreateItem(v);
if (y != null)
{
// Owner must be set before LoadXml, because attribute loading can reach SetText, which calls into
// Owner; elements that CreateItem cannot build yield null and are skipped with their subtrees.
AppendChild(y);
y.Owner = Owner;
y.LoadXml(m);
}
}
}
}
protected virtual void OnLoadNode(System.Xml.XmlNode e, LoadContext4 m)
{
}
protected virtual void ClearChildren()
{
ShapeCursor m = GetChildren().CreateSession();
try
{
// Each child clears its own subtree first, and this node's links and text are dropped afterwards,
// leaving it detached.
while (m.Advance())
{
XmlNodeBase e = m.GetCurrent();
e.ClearTree();
}
}
finally
{
System.IDisposable v = ((object)m) as System.IDisposable;
if (v != null)
{
v.Dispose();
}
}
Parent = null;
FirstChild = null;
LastChild = null;
NextSibling = null;
text = null;
}
protected virtual void ApplyValue(int e, string m)
{
// Only index 29 is handled here, and it goes to SetText; every other index is ignored in this base
// version.
if (e != 29)
return;
SetText(m);
}
protected virtual void OnChanged()
{
if (changed == null)
return;
changed.Invoke(this);
}
protected virtual void OnChildAdded(XmlNodeBase e, XmlNodeBase m)
{
if (childAdded == null)
return;
childAdded.Invoke(this, e, m);
}
protected virtual void OnChildRemoved(XmlNodeBase e, XmlNodeBase m)
{
if (childRemoved == null)
return;
childRemoved.Invoke(this, e, m);
}
protected virtual void OnChildMoved(XmlNodeBase e, XmlNodeBase m, XmlNodeBase v)
{
if (childMoved == null)
return;
childMoved.Invoke(this, e, m, v);
}
public string GetTypeName()
{
// Kinds without a case return the empty string, and Comment and Document share one name.
string e = string.Empty;
switch (GetKind())
{
case ElementKind3.Attribute:
e= StringTable.ResolveString(-1508993568);
break;
case ElementKind3.DocumentFragment:
e= StringTable.ResolveString(-1508993641);
break;
case ElementKind3.XmlDeclaration:
e= StringTable.ResolveString(-1508993640);
break;
case ElementKind3.Comment:
case ElementKind3.Document:
e= StringTable.ResolveString(-1508993570);
break;
case ElementKind3.Element:
e= StringTable.ResolveString(-1508993650);
break;
case ElementKind3.EntityReference:
e= StringTable.ResolveString(-1508993613);
break;
case ElementKind3.Notation:
e= StringTable.ResolveString(-1508993628);
break;
case ElementKind3.ProcessingInstruction:
e= StringTable.ResolveString(-1508993622);
break;
case ElementKind3.Text:
e= StringTable.ResolveString(-1508993701);
break;
case ElementKind3.DocumentType:
e= StringTable.ResolveString(-1508993716);
break;
}
return e;
}
public WebSession GetChildren()
{
return new WebSession(this);
}
public XmlNodeBase GetParent()
{
return Parent;
}
public XmlNodeBase GetNextSibling()
{
return NextSibling;
}
public XmlNodeBase GetPreviousSibling()
{
if (Parent == null)
return null;
XmlNodeBase e = null;
XmlNodeBase m;
ShapeCursor v;
// The scan stops at this node and returns the child just before it, or null when this node is
// first or has no parent.
v= Parent.GetChildren().CreateSession();
try
{
while (v.Advance())
{
m= v.GetCurrent();
if (((object)m) == ((object)this))
break;
e= m;
}
}
finally
{
System.IDisposable x = ((object)v) as System.IDisposable;
if (x != null)
{
x.Dispose();
}
}
return e;
}
public XmlNodeBase GetFirstChild()
{
return FirstChild;
}
public XmlNodeBase GetLastChild()
{
return LastChild;
}
public Diagram GetOwner()
{
return Owner;
}
public void SetOwner(Diagram e)
{
Owner = e;
}
public string GetText()
{
return text;
}
public void SetText(string e)
{
// If another node already holds the new text, that node is given a fresh unique name based on its
// type name, so the Owner's lookup keeps one node per name.
if (e != null)
{
XmlNodeBase m;
m= Owner.Find(e);
if (m != null && ((object)m) != ((object)this))
{
string v = Owner.MakeUniqueName(null, m.GetTypeName());
m.text= v;
}
}
// The old text is unregistered by mapping it to null before the new one is registered; passing
// null only clears the text, and the change is raised either way.
if (text != null)
Owner.Register(null, text);
if (e != null)
{
text= e;
Owner.Register(this, text);
}
else
{
text= null;
}
OnChanged();
}
public void AddChanged(XmlNodeBaseChangedCallback e)
{
XmlNodeBaseChangedCallback m = changed;
XmlNodeBaseChangedCallback v;
do
{
v = m;
XmlNodeBaseChangedCallback x = (XmlNodeBaseChangedCallback)Delegate.Combine(v, e);
m = Interlocked.CompareExchange(ref changed, x, v);
}
while (((object)m) != ((object)v));
}
public void RemoveChanged(XmlNodeBaseChangedCallback e)
{
XmlNodeBaseChangedCallback m = changed;
XmlNodeBaseChangedCallback v;
do
{
v = m;
XmlNodeBaseChangedCallback x = (XmlNodeBaseChangedCallback)Delegate.Remove(v, e);
m = Interlocked.CompareExchange(ref changed, x, v);
}
while (((object)m) != ((object)v));
}
public void AddChildAdded(XmlNodeBaseChildAddedCallback e)
{
XmlNodeBaseChildAddedCallback m = childAdded;
XmlNodeBaseChildAddedCallback v;
do
{
v = m;
XmlNodeBaseChildAddedCallback x = (XmlNodeBaseChildAddedCallback)Delegate.Combine(v, e);
m = Interlocked.CompareExchange(ref childAdded, x, v);
}
while (((object)m) != ((object)v));
}
public void RemoveChildAdded(XmlNodeBaseChildAddedCallback e)
{
XmlNodeBaseChildAddedCallback m = childAdded;
XmlNodeBaseChildAddedCallback v;
do
{
v = m;
XmlNodeBaseChildAddedCallback x = (XmlNodeBaseChildAddedCallback)Delegate.Remove(v, e);
m = Interlocked.CompareExchange(ref childAdded, x, v);
}
while (((object)m) != ((object)v));
}
public void AddChildRemoved(XmlNodeBaseChildRemovedCallback e)
{
XmlNodeBaseChildRemovedCallback m = childRemoved;
XmlNodeBaseChildRemovedCallback v;
do
{
v = m;
XmlNodeBaseChildRemovedCallback x = (XmlNodeBaseChildRemovedCallback)Delegate.Combine(v, e);
m = Interlocked.CompareExchange(ref childRemoved, x, v);
}
while (((object)m) != ((object)v));
}
public void RemoveChildRemoved(XmlNodeBaseChildRemovedCallback e)
{
XmlNodeBaseChildRemovedCallback m = childRemoved;
XmlNodeBaseChildRemovedCallback v;
do
{
v = m;
XmlNodeBaseChildRemovedCallback x = (XmlNodeBaseChildRemovedCallback)Delegate.Remove(v, e);
m = Interlocked.CompareExchange(ref childRemoved, x, v);
}
while (((object)m) != ((object)v));
}
public void AddChildMoved(XmlNodeBaseChildMovedCallback e)
{
XmlNodeBaseChildMovedCallback m = childMoved;
XmlNodeBaseChildMovedCallback v;
do
{
v = m;
XmlNodeBaseChildMovedCallback x = (XmlNodeBaseChildMovedCallback)Delegate.Combine(v, e);
m = Interlocked.CompareExchange(ref childMoved, x, v);
}
while (((object)m) != ((object)v));
}
public void RemoveChildMoved(XmlNodeBaseChildMovedCallback e)
{
XmlNodeBaseChildMovedCallback m = childMoved;
XmlNodeBaseChildMovedCallback v;
do
{
v = m;
XmlNodeBaseChildMovedCallback x = (XmlNodeBaseChildMovedCallback)Delegate.Remove(v, e);
m = Interlocked.CompareExchange(ref childMoved, x, v);
}
while (((object)m) != ((object)v));
}
}
