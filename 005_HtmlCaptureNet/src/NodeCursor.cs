/// <summary>
/// Steps once through a root node's direct children. The first MoveNext takes the first child,
/// later calls follow GetNext, and Reset starts again from the beginning.
/// </summary>
internal sealed class NodeCursor
{
  private DocumentNode mRoot;
  private DocumentNode mCurrent;
  private bool mAtStart = true;

  public NodeCursor(DocumentNode root)
  {
    mRoot = root;
  }

  public void Reset()
  {
    mAtStart = true;
    mCurrent = null;
  }

  public DocumentNode Current()
  {
    return mCurrent;
  }

  public bool MoveNext()
  {
    if (mAtStart)
    {
      mAtStart = false;
      mCurrent = mRoot.GetFirstChild();
    }
    else if (mCurrent != null)
    {
      mCurrent = mCurrent.GetNext();
    }

    return mCurrent != null;
  }
}
