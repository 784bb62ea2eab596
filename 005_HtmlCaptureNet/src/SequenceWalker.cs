/// <summary>
///     Walks the children of a tree node.
/// </summary>
internal sealed class SequenceWalker {
    /// <summary>
    ///     Parent node.
    /// </summary>
    private TreeNode timeline;

    /// <summary>
    ///     Current child node.
    /// </summary>
    private TreeNode previous;

    /// <summary>
    ///     Has the walk been reset.
    /// </summary>
    private bool reset = true;

    /// <summary>
    ///     Constructor.
    /// </summary>
    /// <param name="tline">
    ///     Parent node.
    /// </param>
    public SequenceWalker(TreeNode tline) {
        this.timeline = tline;
    }

    /// <summary>
    ///     Reset the walk.
    /// </summary>
    public void Reset() {
        // Clears the position so the next MoveNext starts again at the first child.
        this.reset = true;
        this.previous = null;
    }

    /// <summary>
    ///     Get the current child node.
    /// </summary>
    public TreeNode GetCurrent() {
        return previous;
    }

    /// <summary>
    ///     Move onto the next child node.
    /// </summary>
    /// <returns>
    ///     Moved onto next position?
    /// </returns>
    public bool MoveNext() {
        // The first move after creation or Reset fetches the first child; later moves follow
        // siblings.
        if (reset) {
            reset = false;
            previous = timeline.GetFirstChild();
        } else {
            // Once past the last child the walk stays at null and keeps returning false.
            if (previous != null) {
                previous = previous.GetNextSibling();
            }
        }

        return previous != null;
    }
}
