using Syteren.HtmlCaptureNet;

/// <summary>
/// Forward-only cursor over root's direct children; the first Advance moves onto the first child.
/// </summary>
internal sealed class ItemCursor2 : System.IDisposable
{
  private Node root;
  private Node current;
  private bool atStart = true;
  public ItemCursor2(Node root)
  {
    this.root = root;
  }

  public void Rewind()
  {
    this.atStart = true;
    this.current = null;
    return;
  }

  public Node GetCurrent()
  {
    return this.current;
  }

  public bool Advance()
  {
    if (this.atStart)
    {
      this.atStart = false;
      this.current = this.root.GetFirstChild();
    }
    else if (this.current != null)
    {
      this.current = this.current.GetNextSibling();
    }

    // Once current is null, later calls keep returning false until Rewind.
    return !(this.current == null);
  }

  /// <summary>
  /// Ends a walk: the cursor goes back to the start, as after Rewind.
  /// </summary>
  public void Dispose()
  {
    this.Rewind();
  }
}
