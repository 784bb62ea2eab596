/// <summary>
/// Event arguments carrying a single integer index, read through GetIndex.
/// </summary>
internal sealed class IndexEventArgs : System.EventArgs
{
    private int index;

    internal IndexEventArgs(int index)
    {
        this.index = index;
    }

    public int GetIndex()
    {
        return this.index;
    }
}
