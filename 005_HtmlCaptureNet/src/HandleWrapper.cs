/// <summary>
/// Wraps a configuration element and creates cursors over it.
/// </summary>
sealed class HandleWrapper
{
    //================================ Data Members ================================
    private ConfigElement element;

    //================================ Public Members ================================
    public HandleWrapper(ConfigElement element)
    {
        // The same element is shared by every cursor this wrapper creates.
        this.element = element;
    }

    public ItemCursor CreateHandle()
    {
        // Each call returns a fresh cursor over the element.
        return new ItemCursor(element);
    }
}
