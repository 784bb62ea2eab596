using System;
using System.Drawing;
using System.Drawing.Drawing2D;

/// <summary>
/// パスに図形を描くユーティリティ
/// </summary>
/// <remarks>
/// 渡されたパスに現在位置から指定座標までの円弧を追加する
/// </remarks>
internal sealed class ArcPathBuilder
{
    /// <summary>
    /// 単位円上の開始角度から終了角度までの円弧を楕円に変換したベジェ曲線を、指定したパスに追加します
    /// </summary>
    /// <param name="path">
    /// 追加対象の GraphicsPath
    /// </param>
    /// <param name="px">
    /// 曲線の開始点の X 座標
    /// </param>
    /// <param name="py">
    /// 曲線の開始点の Y 座標
    /// </param>
    /// <param name="cx">
    /// 単位円座標での中心 X 座標
    /// </param>
    /// <param name="cy">
    /// 単位円座標での中心 Y 座標
    /// </param>
    /// <param name="start">
    /// 開始角度（ラジアン）
    /// </param>
    /// <param name="end">
    /// 終了角度（ラジアン）
    /// </param>
    /// <param name="rx">
    /// 楕円の X 半径
    /// </param>
    /// <param name="ry">
    /// 楕円の Y 半径
    /// </param>
    /// <param name="angle">
    /// 楕円の傾き（度）
    /// </param>
    public static void AddUnitArcBezier(GraphicsPath path, float px, float py, float cx, float cy, float start, float end, float rx, float ry, float angle)
    {
        // The tilt angle comes in degrees, so it is converted to radians before Sin and Cos.
        float sin = (float)Math.Sin(angle * (Math.PI / 180.0f));
        float cos = (float)Math.Cos(angle * (Math.PI / 180.0f));

        // 単位円座標から元の座標への変換行列
        float m11 = cos * rx;
        // The columns scale the unit circle by rx and ry and then rotate it by the angle, mapping
        // unit-circle points back to path coordinates.
        float m12 = -sin * ry;
        float m21 = sin * rx;
        float m22 = cos * ry;

        /// 制御点までの距離を求める
        float delta = 0.5f * (end - start);
        // The control-point distance for one cubic segment follows 8/3·sin²(δ/2)/sin(δ) with δ
        // half the sweep. For a 90° segment, δ is π/4 and bcp is about 0.552.
        float bcp = (float)(8.0 / 3.0 * Math.Sin(delta * 0.5f) * Math.Sin(delta * 0.5f) / Math.Sin(delta));

        // Each control point lies along the tangent at its endpoint: forward from the start and
        // backward from the end.
        float tbcp1 = cx + (float)Math.Cos(start) - bcp * (float)Math.Sin(start);
        float sbcp1 = cy + (float)Math.Sin(start) + bcp * (float)Math.Cos(start);
        float tend = cx + (float)Math.Cos(end);
        float send = cy + (float)Math.Sin(end);
        float tbcp2 = tend + bcp * (float)Math.Sin(end);
        float sbcp2 = send - bcp * (float)Math.Cos(end);

        /// 制御点(p2,p3)を作る
        path.AddBezier(
                            px, py,
                            m11 * tbcp1 + m12 * sbcp1, m21 * tbcp1 + m22 * sbcp1,
                            m11 * tbcp2 + m12 * sbcp2, m21 * tbcp2 + m22 * sbcp2,
                            m11 * tend + m12 * send, m21 * tend + m22 * send);
    }

    /// <summary>
    /// 現在座標を開始点とし、指定した目標座標を終了点とする指定した（x,y）半径で angle（0～180）
    /// 度回転した円の円弧を表す楕円弧をパスに追加します。楕円弧を描くために 1 つまたは複数のベジエ
    /// 曲線が追加されます。
    /// </summary>
    /// <param name="path">
    /// 追加対象の GraphicsPath。
    /// </param>
    /// <param name="x1">
    /// 現在点の x 座標。
    /// </param>
    /// <param name="y1">
    /// 現在点の y 座標。
    /// </param>
    /// <param name="rx">
    /// 円弧に対して x 半径。
    /// </param>
    /// <param name="ry">
    /// 円弧に対して y 半径。
    /// </param>
    /// <param name="angle">
    /// 楕円が回転する x 軸に対する角度。
    /// </param>
    /// <param name="largeArcFlag">
    /// 円弧に対して角度の大きい方か小さい方のどちらを使うかに基づいて、0 または 1 の値をとるフラグ。
    /// </param>
    /// <param name="sweepFlag">
    /// 描かれる円弧のそちらに基づいて、0 または 1 の値をとるフラグ。
    /// </param>
    /// <param name="x2">
    /// 円弧の終了点の x 座標。
    /// </param>
    /// <param name="y2">
    /// 円弧の終了点の y 座標。
    /// </param>
    public static void AddArcPath(GraphicsPath path, float x1, float y1, float rx, float ry, float angle, int largeArcFlag, int sweepFlag, float x2, float y2)
    {
        float sina = (float)System.Math.Sin(angle * (System.Math.PI / 180.0f));
        float cosa = (float)System.Math.Cos(angle * (System.Math.PI / 180.0f));

        // This is the half-chord from the end point to the start point, rotated into the ellipse's
        // axis frame.
        float cpx = (x1 - x2) * 0.5f * cosa + (y1 - y2) * 0.5f * sina;
        float cpy = -(x1 - x2) * 0.5f * sina + (y1 - y2) * 0.5f * cosa;

        // Negative radii are treated as their absolute values.
        if (rx < 0)
        {
            rx = -rx;
        }
        if (ry < 0)
        {
            ry = -ry;
        }

        // Corrects out-of-range radii
        float check = cpx * cpx / (rx * rx) + cpy * cpy / (ry * ry);
        // When the endpoints cannot both lie on an ellipse of these radii, both radii grow by the
        // same factor until the ellipse just fits. For example, check = 4 doubles rx and ry.
        if (check > 1)
        {
            check = (float)System.Math.Sqrt(check);
            rx *= check;
            ry *= check;
        }

        // This inverse transform maps path points into a frame where the ellipse becomes a unit
        // circle.
        float cdash11 = cosa / rx, cdash12 = sina / rx;
        float cdash21 = -sina / ry, cdash22 = cosa / ry;

        float dash1X = cdash11 * x1 + cdash12 * y1, dash1Y = cdash21 * x1 + cdash22 * y1;
        float dash2X = cdash11 * x2 + cdash12 * y2, dash2Y = cdash21 * x2 + cdash22 * y2;

        float phi = (dash1X - dash2X) * (dash1X - dash2X) + (dash1Y - dash2Y) * (dash1Y - dash2Y);

        // phi is the squared chord length in unit-circle space. A negative s comes only from
        // rounding after the radius correction, so it is clamped so the center falls on the chord
        // midpoint.
        float s = 1.0f / phi - 0.25f;
        if (s < 0f)
        {
            s = 0f;
        }

        float sqrt = (float)System.Math.Sqrt(s);
        // Of the two possible centers, the flags choose which side of the chord the center lies
        // on.
        if (largeArcFlag == sweepFlag)
        {
            sqrt = -sqrt;
        }

        float cxdash = 0.5f * (dash1X + dash2X) - sqrt * (dash2Y - dash1Y);
        float cydash = 0.5f * (dash1Y + dash2Y) + sqrt * (dash2X - dash1X);

        float t1 = (float)System.Math.Atan2(dash1Y - cydash, dash1X - cxdash);
        float t2 = (float)System.Math.Atan2(dash2Y - cydash, dash2X - cxdash);
        float tc = t2 - t1;

        // The sweep is forced to be positive when sweepFlag is set and negative when it is clear.
        if (tc < 0f && sweepFlag != 0)
        {
            tc += 2.0f * (float)System.Math.PI;
        }
        else if (tc > 0f && sweepFlag == 0)
        {
            tc -= 2.0f * (float)System.Math.PI;
        }
        int m;
        // The divisor is just above π/2, so each segment sweeps at most about 90°. A zero sweep
        // gives no segments and adds nothing.
        int n = (int)System.Math.Ceiling(System.Math.Abs(tc / 1.5717964f));
        PointF scursor = new PointF(x1, y1);
        for (m = 0; m < n; m++)
        {
            // Each segment starts at the last point already in the path, so the path must hold a
            // point before the first call.
            scursor = path.GetLastPoint();
            AddUnitArcBezier(path, scursor.X, scursor.Y, cxdash, cydash, t1 + m * tc / n, t1 + (m + 1) * tc / n,
                                rx, ry, angle);
        }
    }

}
