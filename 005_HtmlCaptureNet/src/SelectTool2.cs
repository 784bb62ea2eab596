/// <summary>
/// Node type whose only behavior is reporting the Select kind.
/// </summary>
internal sealed class SelectTool2 : XmlNodeBase
{
    public SelectTool2()
    {
    }

    public override ElementKind3 GetKind()
    {
        return ElementKind3.Select;
    }
}
