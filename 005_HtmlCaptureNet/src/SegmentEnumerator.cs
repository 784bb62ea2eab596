/*
 * Walks a Node2's children in order: the first MoveNext loads the first child, each later call
 * follows GetNextSibling, and Reset starts over.
 */
using System.Xml.XPath;

using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Text;

/// <summary>
/// Walks the child nodes of a node one after another.
/// </summary>
internal sealed class SegmentEnumerator
{
	private Node2 owner;
	private Node2 current;
	private bool atStart = true;
		
	public SegmentEnumerator(Node2 node)
	{
		owner = node;
	}

	public void Reset() 
	{
		atStart = true;
		current = null;
	}
	public Node2 GetCurrent()
	{
		return current;
	}

	public bool MoveNext() 
	{
		if (atStart == true)
		{
			atStart = false;
			current = owner.GetFirstChild();
		}
		else 
		{
			if (current != null)
				current = current.GetNextSibling();
		}
		// Once current is null, MoveNext keeps returning false until Reset. If GetFirstChild
		// returns null, the first call already returns false.
		return (current != null);
	}
}
