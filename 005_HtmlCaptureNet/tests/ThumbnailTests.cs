/*
 * xUnit tests for ThumbnailOptions.CreateThumbnail and ImageOverlay. They check how each fit mode
 * sizes a thumbnail from a solid-colour source, how margins and background fill the result, and
 * how a crop rectangle is honoured or ignored. They also check that every option setter raises
 * Changed.
 */
using System.Drawing;
using Syteren.HtmlCaptureNet;
using Xunit;

public class ThumbnailTests
{
    private static Bitmap Source(int width, int height, Color color)
    {
        Bitmap bitmap = new Bitmap(width, height);
        using (Graphics g = Graphics.FromImage(bitmap)) g.Clear(color);
        return bitmap;
    }

    /// <summary>
    /// Builds options with one mode and requested size, thumbnails a blue source, and returns only
    /// the resulting size, disposing both bitmaps.
    /// </summary>
    private static Size Thumb(ThumbFitMode mode, Size request, Size source)
    {
        ThumbnailOptions options = new ThumbnailOptions();
        options.ThumbSize = request;
        options.FitMode = mode;
        using (Bitmap src = Source(source.Width, source.Height, Color.Blue))
        using (Bitmap thumb = options.CreateThumbnail(src))
            return thumb.Size;
    }

    [Fact]
    public void FitModesSizeTheThumbnail()
    {
        // 200x100 scaled by 0.5 fits 100x100 as 100x50; 100x200 fits as 50x100.
        Assert.Equal(new Size(100, 50), Thumb(ThumbFitMode.FitToPage, new Size(100, 100), new Size(200, 100)));
        Assert.Equal(new Size(50, 100), Thumb(ThumbFitMode.FitToPage, new Size(100, 100), new Size(100, 200)));
        // Width 200 becomes 100, a scale of 0.5, so the height 400 becomes 200, and the requested
        // height of 50 is ignored.
        Assert.Equal(new Size(100, 200), Thumb(ThumbFitMode.FitToWidth, new Size(100, 50), new Size(200, 400)));
        // 200x200 scales to 100x100 and is cut to 50 high. 200x80 becomes 100x40, already shorter
        // than 50, so it is not padded.
        Assert.Equal(new Size(100, 50), Thumb(ThumbFitMode.FitToWidthCrop, new Size(100, 50), new Size(200, 200)));
        Assert.Equal(new Size(100, 40), Thumb(ThumbFitMode.FitToWidthCrop, new Size(100, 50), new Size(200, 80)));
        // Height 200 becomes 50, a scale of 0.25, so the width 100 becomes 25.
        Assert.Equal(new Size(25, 50), Thumb(ThumbFitMode.FitToHeight, new Size(100, 50), new Size(100, 200)));
        // 200x100 scales to 100x50 and is then cut to 30 wide.
        Assert.Equal(new Size(30, 50), Thumb(ThumbFitMode.FitToHeightCrop, new Size(30, 50), new Size(200, 100)));
        Assert.Equal(new Size(70, 30), Thumb(ThumbFitMode.FitExactly, new Size(70, 30), new Size(200, 100)));
    }

    [Fact]
    public void NoThumbnailSizeKeepsTheNaturalSizePlusMargins()
    {
        ThumbnailOptions options = new ThumbnailOptions();
        // 40x30 becomes 52x44, so the first and third values add to the width (5+7) and the second
        // and fourth to the height (6+8).
        options.Padding = new Margin(5, 6, 7, 8);
        options.Background = Color.Red;
        using (Bitmap src = Source(40, 30, Color.Blue))
        using (Bitmap thumb = options.CreateThumbnail(src))
        {
            Assert.Equal(new Size(52, 44), thumb.Size);
            Assert.Equal(Color.Red.ToArgb(), thumb.GetPixel(2, 2).ToArgb());
            Assert.Equal(Color.Blue.ToArgb(), thumb.GetPixel(20, 20).ToArgb());
            // (2,2) and (50,42) fall in the red margin, and (20,20) falls on the blue image.
            Assert.Equal(Color.Red.ToArgb(), thumb.GetPixel(50, 42).ToArgb());
        }
    }

    [Fact]
    public void ClipRectangleCutsTheSourceAndOneOutsideIsIgnored()
    {
        ThumbnailOptions options = new ThumbnailOptions();
        using (Bitmap src = Source(100, 100, Color.Blue))
        {
            using (Graphics g = Graphics.FromImage(src)) g.FillRectangle(Brushes.Lime, 50, 50, 50, 50);
            // The crop lies wholly inside the lime bottom-right quarter.
            options.Crop = new Rectangle(50, 50, 30, 20);
            using (Bitmap thumb = options.CreateThumbnail(src))
            {
                Assert.Equal(new Size(30, 20), thumb.Size);
                Assert.Equal(Color.Lime.ToArgb(), thumb.GetPixel(15, 10).ToArgb());
            }
            // A crop entirely outside the source is ignored, and the full 100x100 is kept.
            options.Crop = new Rectangle(500, 500, 10, 10);
            using (Bitmap thumb = options.CreateThumbnail(src))
                Assert.Equal(new Size(100, 100), thumb.Size);
        }
    }

    [Fact]
    public void EveryOptionChangeIsAnnounced()
    {
        ThumbnailOptions options = new ThumbnailOptions();
        int changes = 0;
        // Each of the five setters raises Changed once, even when given empty values.
        options.Changed += delegate { changes++; };
        options.ThumbSize = new Size(10, 10);
        options.FitMode = ThumbFitMode.FitToHeight;
        options.Crop = Rectangle.Empty;
        options.Padding = Margin.Empty;
        options.Background = Color.White;
        Assert.Equal(5, changes);
    }

    [Fact]
    public void UnlicensedOverlayMarksTheImage()
    {
        using (Bitmap bitmap = Source(64, 64, Color.White))
        {
            // The overlay must change at least one pixel of an all-white image.
            ImageOverlay.ApplyOverlay(bitmap);
            bool marked = false;
            for (int x = 0; x < 64 && !marked; x++)
                for (int y = 0; y < 64 && !marked; y++)
                    marked = bitmap.GetPixel(x, y).ToArgb() != Color.White.ToArgb();
            Assert.True(marked);
        }
    }
}
