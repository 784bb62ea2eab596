/// <summary>
/// Event data pairing an index with a name, both set once by the internal constructor.
/// </summary>
internal sealed class ItemEventArgs : System.EventArgs
{
    private int index;

    private string name;

    internal ItemEventArgs(int index, string name)
    {
        this.index = index;
        this.name = name;
    }

    public int GetIndex()
    {
        return index;
    }

    public string GetName()
    {
        return name;
    }
}
