/// <summary>
/// Holds one DocumentNode and wraps it in a new NodeCursor on each CreatePlan call.
/// </summary>
internal sealed class ContextProvider {
	private DocumentNode document;
	public ContextProvider(DocumentNode x1)
	{
		document = x1;
	}
	public NodeCursor CreatePlan()
	{
		return new NodeCursor(document);
	}
}
