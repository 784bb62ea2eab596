using System.Drawing;
using System.Drawing.Drawing2D;
using Xunit;

public class SceneTests
{
    [Fact]
    public void PathDataBuildsTheFigure()
    {
        using (GraphicsPath path = new GraphicsPath())
        {
            Assert.True(PathDataParser2.ParsePath("M 10 10 L 30 10 l 0,20 Z", path));
            RectangleF bounds = path.GetBounds();
            Assert.Equal(new RectangleF(10, 10, 20, 20), bounds);
        }
    }

    [Fact]
    public void NumbersWithoutACommandRepeatTheMoveAsLine()
    {
        using (GraphicsPath path = new GraphicsPath())
        {
            PathDataParser2.ParsePath("M0 0 40 0 40-30", path);
            Assert.Equal(new RectangleF(0, -30, 40, 30), path.GetBounds());
        }
    }

    [Fact]
    public void PathDataWithoutNumbersIsRejected()
    {
        using (GraphicsPath path = new GraphicsPath())
            Assert.Throws<System.FormatException>(() => PathDataParser2.ParsePath("M 10", path));
    }
}
