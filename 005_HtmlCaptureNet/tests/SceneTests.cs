/*
 * xUnit tests for path-data parsing, culture-independent transform and length parsing, and the
 * scene graph. The scene tests cover parent-to-child transforms, vetoed refreshes, hit testing and
 * lookups by value. Path tests inspect the GraphicsPath that PathDataParser2.ParsePath fills in,
 * and check its bounds and figure start points.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Linq;
using Xunit;

public class SceneTests
{
    [Fact]
    public void PathDataBuildsTheFigure()
    {
        using (GraphicsPath path = new GraphicsPath())
        {
            // Move to (10,10), line to (30,10), then the relative l 0,20 reaches (30,30), so the
            // bounds are 20 by 20 starting at (10,10).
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
            // Pairs after a move become implicit lines, and the minus sign alone separates
            // "40-30", so the points are (0,0), (40,0) and (40,-30).
            PathDataParser2.ParsePath("M0 0 40 0 40-30", path);
            Assert.Equal(new RectangleF(0, -30, 40, 30), path.GetBounds());
        }
    }

    [Fact]
    public void PathDataWithoutNumbersIsRejected()
    {
        // A move with only one coordinate cannot form a point, so it throws FormatException
        // instead of returning false.
        using (GraphicsPath path = new GraphicsPath())
            Assert.Throws<System.FormatException>(() => PathDataParser2.ParsePath("M 10", path));
    }

    [Fact]
    public void EachMoveAndTheLineAfterACloseStartAFigureWhereTheySay()
    {
        using (GraphicsPath path = new GraphicsPath())
        {
            PathDataParser2.ParsePath("M0 0 L10 0 M20 20 L30 20 M40 40 L50 40 L50 50 Z l5 0 M100 100 A10 10 0 0 1 120 100", path);
            // In GDI+, a path type whose low three bits are 0 marks a point that starts a figure.
            PointF[] starts = path.PathPoints.Where((p, i) => (path.PathTypes[i] & 7) == 0).ToArray();
            // The fourth start is (40,40): after Z, the relative l5 0 opens a new figure at the
            // closed subpath's start point.
            Assert.Equal(new[] { new PointF(0, 0), new PointF(20, 20), new PointF(40, 40), new PointF(40, 40), new PointF(100, 100) }, starts);
        }
    }

    [Fact]
    public void TransformsAndLengthsReadPointDecimalsUnderACommaCultureAndSkewByTheAngle()
    {
        CultureInfo saved = CultureInfo.CurrentCulture;
        // de-DE uses a comma as its decimal separator, so "1.5" parses only if the parsers ignore
        // the current culture.
        CultureInfo.CurrentCulture = new CultureInfo("de-DE");
        try
        {
            Matrix matrix = new Matrix();
            Assert.True(TextParsers.TryParseTransform("translate(1.5 0)", ref matrix));
            Assert.Equal(1.5f, matrix.OffsetX);
            LengthValue2 length = default(LengthValue2);
            Assert.True(LengthValue2.TryParse("1.5", ref length));
            Assert.Equal(1.5f, length.pixels);
            matrix = new Matrix();
            Assert.True(TextParsers.TryParseTransform("skewX(45)", ref matrix));
            // skewX(45) stores tan 45° = 1 in the shear element, checked to 4 decimals.
            Assert.Equal(1f, matrix.Elements[2], 4);
        }
        finally
        {
            CultureInfo.CurrentCulture = saved;
        }
    }

    [Fact]
    public void AMatrixAfterATranslateIsComposedWithIt()
    {
        Matrix matrix = new Matrix();
        Assert.True(TextParsers.TryParseTransform("translate(10 0) matrix(2 0 0 2 0 0)", ref matrix));
        // The offset stays 10 and is not scaled to 20, so the matrix applies inside the translated
        // frame.
        Assert.Equal(new[] { 2f, 0f, 0f, 2f, 10f, 0f }, matrix.Elements);
    }

    [Fact]
    public void ChildrenFollowTheirParentAndItemsTheirTransformAttribute()
    {
        Syteren.HtmlCaptureNet.SceneView scene = new Syteren.HtmlCaptureNet.SceneView();
        Syteren.HtmlCaptureNet.ElementBase2 parent = new Syteren.HtmlCaptureNet.ElementBase2();
        Syteren.HtmlCaptureNet.ElementBase2 child = new Syteren.HtmlCaptureNet.ElementBase2();
        parent.SetOwner(scene);
        child.SetOwner(scene);
        parent.AppendChild(child);
        // The world transform is read once before the parent moves, so the later assertion shows
        // that the child picks up the parent's new translation.
        child.GetWorldTransform();
        parent.Translate(10, 20);
        Assert.Equal(new[] { 10f, 20f }, new[] { child.GetWorldTransform().OffsetX, child.GetWorldTransform().OffsetY });

        Syteren.HtmlCaptureNet.ElementBase2 root = new Syteren.HtmlCaptureNet.ElementBase2();
        root.GetWorldTransform();
        root.SetAttribute(Syteren.HtmlCaptureNet.NameRegistry.GetName(31), "translate(5 0)");
        // The attribute's value is parsed as a transform, and it moves root 5 along x.
        Assert.Equal(5f, root.GetWorldTransform().OffsetX);
    }

    [Fact]
    public void AVetoedRefreshKeepsTheLayersAndReadingTheSceneChangesNothing()
    {
        Syteren.HtmlCaptureNet.SceneView scene = new Syteren.HtmlCaptureNet.SceneView();
        scene.AddItem("a");
        // The handler sets handled, which vetoes the refresh, so layer "a" stays.
        scene.AddValidating((Syteren.HtmlCaptureNet.SceneView s, ref bool handled) => handled = true);
        scene.Refresh();
        Assert.Single(scene.GetItems());

        RoundedRectangle rect = new RoundedRectangle();
        rect.SetOwner(scene);
        rect.SetWidth(20f);
        rect.SetHeight(20f);
        LabelLayer layer = scene.GetItemAt(0);
        layer.AppendChild(rect);
        // The point (5,5) lies inside the 20 by 20 rectangle, so the hit test returns the
        // rectangle itself and not its layer.
        Assert.Same(rect, scene.HitTest(new PointF(5, 5)));
        Assert.Same(scene, layer.GetParent());

        LabelLayer other = new LabelLayer("b");
        layer.SetOwner(scene);
        other.SetOwner(scene);
        layer.SetValue("shared");
        other.SetValue("shared");
        // With two layers holding the same value, the test expects the lookup to return other.
        Assert.Same(other, scene.FindItem("shared"));
        Assert.Same(layer, scene.FindItem(layer.GetValue()));
    }
}
