/*
 * Defines a document node that reports its shape kind as Outline.
 */
using System.Windows.Forms;

internal sealed class Outline : DocumentNode
{
    public Outline()
    {
    }

    public override ShapeKind GetKind()
    {
        return ShapeKind.Outline;
    }
}
