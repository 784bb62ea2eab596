/// <summary>
/// A node that reports its kind as Pointer and adds nothing else.
/// </summary>
internal sealed class PointerTool : Node2
{
    public PointerTool()
    {
    }

    public override ElementKind2 GetNodeKind()
    {
        return ElementKind2.Pointer;
    }
}
