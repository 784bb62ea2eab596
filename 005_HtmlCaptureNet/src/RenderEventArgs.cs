/*
 * Event data pairing a Graphics surface with a clip size, both fixed by the constructor and
 * exposed only through getters.
 */
using System.Drawing;

internal sealed class RenderEventArgs : System.EventArgs
{
	internal RenderEventArgs(Graphics graphics, Size clipSize)
	{
		this.graphics = graphics;
		this.clipSize = clipSize;
	}

	private Graphics graphics;

	public Graphics GetGraphics()
	{
		return graphics;
	}

	private Size clipSize;

	public Size GetClipSize()
	{
		return clipSize;
	}
}
