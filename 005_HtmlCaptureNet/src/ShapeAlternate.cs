using Syteren.HtmlCaptureNet;

/// <summary>
/// Alternate shape node.
/// </summary>
internal sealed class ShapeAlternate : Node
{
	/// <summary>
	/// Constructor.
	/// </summary>
	public ShapeAlternate ()
	{
	}
	
	/// <summary>
	/// Identifies the node kind.
	/// </summary>
	public override ShapeKind2 GetKind ()
	{
		// This node always reports the Alternate kind.
		return ShapeKind2.Alternate;
	}
}
