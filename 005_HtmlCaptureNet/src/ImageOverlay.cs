using System.Drawing;
using System.Drawing.Drawing2D;

/// <summary>
/// The mark an unlicensed capture carries: a translucent diagonal hatch drawn over the whole image,
/// on top of whatever the page and the handlers drew.
/// </summary>
internal static class ImageOverlay
{
	public static void ApplyOverlay(Bitmap bitmap)
	{
		if (bitmap == null)
		{
			return;
		}
		using (Graphics g = Graphics.FromImage(bitmap))
		using (HatchBrush brush = new HatchBrush(HatchStyle.WideUpwardDiagonal, Color.FromArgb(96, Color.Red), Color.Transparent))
		{
			g.FillRectangle(brush, 0, 0, bitmap.Width, bitmap.Height);
		}
	}
}
