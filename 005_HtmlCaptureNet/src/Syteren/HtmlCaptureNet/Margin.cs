/*
 * Extends the partial Margin struct: Empty builds a new Margin(0) on each read, which passes zero
 * for all four sides.
 */
namespace Syteren.HtmlCaptureNet
{
public partial struct Margin
{
private int left;
private int top;
private int right;
private int bottom;

public static Margin Empty
{
get
{
return new Margin(0);
}
}

public Margin(int all): this(all, all, all, all)
{}
}
}
