/// <summary>
/// Steps through one element's children in sibling order: the first MoveNext fetches the first
/// child, each later call follows the next-sibling link, and Reset rewinds the walk.
/// </summary>
internal sealed class ItemCursor
{
    private ConfigElement source;
    private ConfigElement current;
    private bool atStart;
    public ItemCursor(ConfigElement pageSource)
    {
        source = pageSource;
        atStart = true;
    }

    public void Reset()
    {
        atStart = true;
        current = null;
    }

    public ConfigElement Current
    {
        get
        {
            return current;
        }
    }

    public bool MoveNext()
    {
        if (atStart)
        {
            atStart = false;
            current = source.GetFirstChild();
        }
        else if (current != null)
        {
            current = current.GetNextSibling();
        }
        // Once past the last child, current stays null and every call returns false until Reset.
        bool num = current != null;
        if (!num)
        {
            return false;
        }
        return true;
    }
}
