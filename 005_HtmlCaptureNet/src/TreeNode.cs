/// <summary>
/// Base for nodes of a document tree stored as a singly linked child list: each node keeps its
/// parent, first and last child, and next sibling, and it finds its previous sibling by walking the
/// parent's children. Load builds a subtree from XML, asking the shared CaptureDocument to create a
/// node for each child element and loading it recursively. Insert, remove and replace rewire these
/// links and then fire per-node callbacks, and SetValue keeps node names registered with the
/// document. Callback lists are changed with lock-free compare-and-swap loops.
/// </summary>
internal abstract class TreeNode
{
	/// <summary>
	/// Shared owner document, used to create children and register names; SetValue dereferences it
	/// whenever a non-null value is set or an old value exists.
	/// </summary>
	protected CaptureDocument Context;
	protected TreeNode Parent;
	protected TreeNode FirstChild;
	/// <summary>
	/// FirstChild and LastChild are both null for an empty list; keeping LastChild lets AppendChild
	/// link without walking the list.
	/// </summary>
	protected TreeNode LastChild;
	protected TreeNode NextSibling;
	protected string Value;
	private TreeNodeChangedCallback changed;
	private TreeNodeMovedCallback moved;
	private TreeNodeRemovedCallback removed;
	private TreeNodeReplacedCallback replaced;
	public abstract NodeKind GetKind();
	protected TreeNode()
	{
	}
	public void Load(System.Xml.XmlNode node)
	{
		// Builds the children first, then notifies change listeners once for the whole load.
		this.LoadChildren(node);
		this.RaiseChanged();
	}
	public void Load(System.Xml.XmlNode node, ParseContext context)
	{
		// Separate entry point that only runs the OnLoad hook; it neither builds children nor
		// raises a change.
		this.OnLoad(node, context);
	}
	public void LoadDefault(System.Xml.XmlNode node)
	{
		this.Load(node, default(ParseContext));
	}
	public void Clear()
	{
		this.ClearChildren();
	}
	public void LoadAttribute(System.Xml.XmlAttribute attribute)
	{
		if (attribute == null)
		{
			return;
		}
		this.ApplyAttribute(attribute.Name, attribute.Value);
	}
	public void ApplyAttribute(string name, string value)
	{
		// Names that intern to id 0 are ignored.
		int id = StringInterner.GetOrAddId(name);
		if (id == 0)
		{
			return;
		}
		this.ApplyAttributeId(id, value);
	}
	/// <summary>
	/// Links child directly after 'after', or at the head when 'after' is null; 'after' must
	/// already be a child of this node, and child is not unlinked from any former list, so remove
	/// it first.
	/// </summary>
	public void InsertChild(TreeNode child, TreeNode after)
	{
		TreeNode next;
		if (after != null)
		{
			next = after.NextSibling;
			after.NextSibling = child;
		}
		else
		{
			next = this.FirstChild;
			this.FirstChild = child;
		}
		// Inserting after the tail, or into an empty list, makes child the new tail.
		if (next == null)
		{
			this.LastChild = child;
		}
		child.Parent = this;
		child.NextSibling = next;
		this.RaiseMoved(child, after);
	}
	public void AppendChild(TreeNode child)
	{
		this.InsertChild(child, this.LastChild);
	}
	public TreeNode RemoveChild(TreeNode child)
	{
		// Finding the previous sibling walks child.Parent's children, so removal takes time
		// proportional to the number of siblings, and child.Parent must be this node.
		TreeNode previous = child.GetPreviousSibling();
		TreeNode next = child.NextSibling;
		if (previous != null)
		{
			previous.NextSibling = next;
		}
		else
		{
			this.FirstChild = next;
		}
		// Removing the tail makes the previous sibling the new tail, or null when the list becomes
		// empty.
		if (next == null)
		{
			this.LastChild = previous;
		}
		// Fully detaches the child so it can be inserted elsewhere without stale links.
		child.NextSibling = null;
		child.Parent = null;
		this.RaiseRemoved(child, previous);
		return child;
	}
	/// <summary>
	/// Moves an existing child 'node' within this same list so that it sits directly after 'after',
	/// or first when 'after' is null; its Parent is left as is.
	/// </summary>
	public void ReplaceChild(TreeNode node, TreeNode after)
	{
		if (node == after)
		{
			return;
		}
		TreeNode previous = node.GetPreviousSibling();
		// The node is already in place: for children A, B, C, calling ReplaceChild(C, B) returns
		// with no change and no callback.
		if (previous == after)
		{
			return;
		}
		TreeNode next = node.GetNextSibling();
		// Unlinks node from its current position before relinking it.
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
			// Read after unlinking, so the successor of 'after' no longer includes node.
			next = after.GetNextSibling();
			after.NextSibling = node;
		}
		else
		{
			next = this.FirstChild;
			this.FirstChild = node;
		}
		node.NextSibling = next;
		if (next == null)
		{
			this.LastChild = node;
		}
		// Listeners receive both the node's old predecessor and its new one.
		this.RaiseReplaced(node, previous, after);
	}
	public void MoveTo(TreeNode child, TreeNode newParent)
	{
		// Removal runs first so the child's links are cleared before AppendChild relinks it; this
		// node must be the child's current parent.
		newParent.AppendChild(this.RemoveChild(child));
	}
	protected virtual void LoadChildren(System.Xml.XmlNode node)
	{
		// Reads one attribute of this element before its children; LoadAttribute ignores it when
		// absent.
		this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993577)]);
		foreach (System.Xml.XmlNode xmlNode in node.ChildNodes)
		{
			if (xmlNode.NodeType == System.Xml.XmlNodeType.Element)
			{
				string text = xmlNode.Name;
				// An element with this name is created under a different name when it carries a
				// non-empty value for the given attribute.
				if (text == StringTable.ResolveString(-1508993570))
				{
					System.Xml.XmlAttribute xmlAttribute = xmlNode.Attributes[StringTable.ResolveString(-1508993594)];
					if (xmlAttribute != null && xmlAttribute.Value != string.Empty)
					{
						text = StringTable.ResolveString(-1508993540);
					}
				}
				// CreateItem may return null, in which case the element and its whole subtree are
				// skipped.
				TreeNode child = this.Context.CreateItem(text);
				if (child != null)
				{
					this.AppendChild(child);
					// The child receives the shared document before its own Load, so its
					// descendants inherit it in turn.
					child.Context = this.Context;
					child.Load(xmlNode);
				}
			}
		}
	}
	protected virtual void OnLoad(System.Xml.XmlNode node, ParseContext context)
	{
	}
	protected virtual void ClearChildren()
	{
		// Calls Clear on each child the walker yields, then drops this node's own links and value.
		SequenceWalker walker = this.GetChildren().CreateAccessor();
		try
		{
			while (walker.MoveNext())
			{
				TreeNode child = walker.GetCurrent();
				child.Clear();
			}
		}
		finally
		{
			System.IDisposable disposable = walker as System.IDisposable;
			if (disposable != null)
			{
				disposable.Dispose();
			}
		}
		this.Parent = null;
		this.FirstChild = null;
		this.LastChild = null;
		this.NextSibling = null;
		this.Value = null;
	}
	protected virtual void ApplyAttributeId(int id, string value)
	{
		// Only attribute id 29 is handled here, by setting the node's value; subclasses can
		// override this to handle more ids.
		if (id != 29)
		{
			return;
		}
		this.SetValue(value);
	}
	protected virtual void RaiseChanged()
	{
		// Copying the delegate to a local keeps a concurrent removal from nulling it between the
		// check and the call.
		TreeNodeChangedCallback handler = this.changed;
		if (handler != null)
		{
			handler(this);
		}
	}
	protected virtual void RaiseMoved(TreeNode child, TreeNode after)
	{
		if (this.moved != null)
		{
			this.moved(this, child, after);
		}
	}
	protected virtual void RaiseRemoved(TreeNode child, TreeNode previous)
	{
		if (this.removed != null)
		{
			this.removed(this, child, previous);
		}
	}
	protected virtual void RaiseReplaced(TreeNode node, TreeNode previous, TreeNode after)
	{
		if (this.replaced != null)
		{
			this.replaced(this, node, previous, after);
		}
	}
	public string GetKindName()
	{
		string result = string.Empty;
		NodeKind kind = this.GetKind();
		// Kind8 and Kind9 share one name; any kind not listed yields an empty string.
		switch (kind)
		{
		case NodeKind.Kind4:
			result = StringTable.ResolveString(-1508993568);
			break;
		case NodeKind.Kind11:
			result = StringTable.ResolveString(-1508993641);
			break;
		case NodeKind.Kind3:
			result = StringTable.ResolveString(-1508993640);
			break;
		case NodeKind.Kind8:
		case NodeKind.Kind9:
			result = StringTable.ResolveString(-1508993570);
			break;
		case NodeKind.Kind1:
			result = StringTable.ResolveString(-1508993650);
			break;
		case NodeKind.Kind7:
			result = StringTable.ResolveString(-1508993613);
			break;
		case NodeKind.Kind6:
			result = StringTable.ResolveString(-1508993628);
			break;
		case NodeKind.Kind5:
			result = StringTable.ResolveString(-1508993622);
			break;
		case NodeKind.Kind2:
			result = StringTable.ResolveString(-1508993701);
			break;
		case NodeKind.Kind10:
			result = StringTable.ResolveString(-1508993716);
			break;
		}
		return result;
	}
	public ChildCollection GetChildren()
	{
		return new ChildCollection(this);
	}
	public TreeNode GetParent()
	{
		return this.Parent;
	}
	public TreeNode GetNextSibling()
	{
		return this.NextSibling;
	}
	public TreeNode GetPreviousSibling()
	{
		// A detached node has no previous sibling.
		if (this.Parent == null)
		{
			return null;
		}
		TreeNode previous = null;
		SequenceWalker walker = this.Parent.GetChildren().CreateAccessor();
		try
		{
			// Stops at this node; if the walk ends without finding it, the parent's last child is
			// returned.
			while (walker.MoveNext())
			{
				TreeNode current = walker.GetCurrent();
				if (current == this)
				{
					break;
				}
				previous = current;
			}
		}
		finally
		{
			System.IDisposable disposable = walker as System.IDisposable;
			if (disposable != null)
			{
				disposable.Dispose();
			}
		}
		return previous;
	}
	public TreeNode GetFirstChild()
	{
		return this.FirstChild;
	}
	public TreeNode GetLastChild()
	{
		return this.LastChild;
	}
	public CaptureDocument GetContext()
	{
		return this.Context;
	}
	public void SetContext(CaptureDocument context)
	{
		this.Context = context;
	}
	public string GetValue()
	{
		return this.Value;
	}
	public void SetValue(string value)
	{
		if (value != null)
		{
			// If another node in the document already holds the new name, that node is renamed to
			// a unique name built from its kind name.
			CaptureDocument document = this.Context;
			if (document != null)
			{
				TreeNode existing = document.FindByName(value);
				if (existing != null && existing != this)
				{
					string text = this.Context.MakeUniqueName(null, existing.GetKindName());
					existing.Value = text;
				}
			}
		}
		// Registers the old name against a null node before the new name is claimed.
		if (this.Value != null)
		{
			this.Context.RegisterName(null, this.Value);
		}
		if (value != null)
		{
			this.Value = value;
			this.Context.RegisterName(this, this.Value);
		}
		else
		{
			this.Value = null;
		}
		// Change listeners fire even when the new value is null or unchanged.
		this.RaiseChanged();
	}
	public void AddChanged(TreeNodeChangedCallback handler)
	{
		TreeNodeChangedCallback original;
		TreeNodeChangedCallback combined;
		// Lock-free add that retries until no other thread swapped the delegate between the read
		// and the write; the other Add and Remove methods follow the same pattern.
		do
		{
			original = this.changed;
			combined = original;
			combined = (TreeNodeChangedCallback)System.Delegate.Combine(combined, handler);
		}
		while (System.Threading.Interlocked.CompareExchange<TreeNodeChangedCallback>(ref this.changed, combined, original) != original);
	}
	public void RemoveChanged(TreeNodeChangedCallback handler)
	{
		TreeNodeChangedCallback original;
		TreeNodeChangedCallback combined;
		do
		{
			original = this.changed;
			combined = original;
			combined = (TreeNodeChangedCallback)System.Delegate.Remove(combined, handler);
		}
		while (System.Threading.Interlocked.CompareExchange<TreeNodeChangedCallback>(ref this.changed, combined, original) != original);
	}
	public void AddMoved(TreeNodeMovedCallback handler)
	{
		TreeNodeMovedCallback original;
		TreeNodeMovedCallback combined;
		do
		{
			original = this.moved;
			combined = original;
			combined = (TreeNodeMovedCallback)System.Delegate.Combine(combined, handler);
		}
		while (System.Threading.Interlocked.CompareExchange<TreeNodeMovedCallback>(ref this.moved, combined, original) != original);
	}
	public void RemoveMoved(TreeNodeMovedCallback handler)
	{
		TreeNodeMovedCallback original;
		TreeNodeMovedCallback combined;
		do
		{
			original = this.moved;
			combined = original;
			combined = (TreeNodeMovedCallback)System.Delegate.Remove(combined, handler);
		}
		while (System.Threading.Interlocked.CompareExchange<TreeNodeMovedCallback>(ref this.moved, combined, original) != original);
	}
	public void AddRemoved(TreeNodeRemovedCallback handler)
	{
		TreeNodeRemovedCallback original;
		TreeNodeRemovedCallback combined;
		do
		{
			original = this.removed;
			combined = original;
			combined = (TreeNodeRemovedCallback)System.Delegate.Combine(combined, handler);
		}
		while (System.Threading.Interlocked.CompareExchange<TreeNodeRemovedCallback>(ref this.removed, combined, original) != original);
	}
	public void RemoveRemoved(TreeNodeRemovedCallback handler)
	{
		TreeNodeRemovedCallback original;
		TreeNodeRemovedCallback combined;
		do
		{
			original = this.removed;
			combined = original;
			combined = (TreeNodeRemovedCallback)System.Delegate.Remove(combined, handler);
		}
		while (System.Threading.Interlocked.CompareExchange<TreeNodeRemovedCallback>(ref this.removed, combined, original) != original);
	}
	public void AddReplaced(TreeNodeReplacedCallback handler)
	{
		TreeNodeReplacedCallback original;
		TreeNodeReplacedCallback combined;
		do
		{
			original = this.replaced;
			combined = original;
			combined = (TreeNodeReplacedCallback)System.Delegate.Combine(combined, handler);
		}
		while (System.Threading.Interlocked.CompareExchange<TreeNodeReplacedCallback>(ref this.replaced, combined, original) != original);
	}
	public void RemoveReplaced(TreeNodeReplacedCallback handler)
	{
		TreeNodeReplacedCallback original;
		TreeNodeReplacedCallback combined;
		do
		{
			original = this.replaced;
			combined = original;
			combined = (TreeNodeReplacedCallback)System.Delegate.Remove(combined, handler);
		}
		while (System.Threading.Interlocked.CompareExchange<TreeNodeReplacedCallback>(ref this.replaced, combined, original) != original);
	}
}
