/*
 * Defines an abstract base for interactive canvas tools, a composite canvas item, a cursor factory
 * and an SVG path parser. The tool base keeps per-instance capture and thumbnail settings and
 * forwards each accessor to them, while its virtual mouse hooks record the last pointer positions
 * for subclasses. The composite item walks its children through a cursor to draw them, to union
 * their bounds and to union their clip regions. The parser reads command letters and numbers from
 * a string and appends each segment to a caller-owned GraphicsPath. A static flag carries the kind
 * of the last curve from one segment to the next, so smooth curves can reflect the right control
 * point.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Drawing2D;
using System.Threading;
using System.Windows.Forms;
using Syteren.HtmlCaptureNet;

/// <summary>
/// Only ProcessMouseInput must be supplied by subclasses; every other hook has a default that
/// either does nothing or records pointer positions.
/// </summary>
internal abstract class CaptureElement2
{
	#region メンバ
	#region 保護変数
	protected int pageIndex;
	protected DrawingCanvas2 host;
	/// <summary>
	/// TrackMouseDown sets both points to the press location, but TrackMouseMove updates only this
	/// one, so lastMovePoint keeps the press location until the next press.
	/// </summary>
	protected Point lastClickPoint = new Point();
	protected Point lastMovePoint = new Point();
	#endregion

	#region プライベート変数
	private IBrowser browser;
	private Status status;
	private Bitmap bitmap;
	private Bitmap backBitmap;
	/// <summary>
	/// Changed only through the compare-and-swap loops below, so handlers added or removed from
	/// different threads are not lost.
	/// </summary>
	private CompleteEventHandler completed;
	private CaptureSettings settings = new CaptureSettings();
	private ThumbnailOptions thumbnail = new ThumbnailOptions();
	#endregion
	#endregion

	#region メソッド
	#region コンストラクタ
	public CaptureElement2(DrawingCanvas2 editor)
	{
		this.host = editor;
	}
	#endregion

	#region プロパティ

	public TraceLevel TraceVerbosity()
	{
		return TraceLogger.GetLevel();
	}

	public void SetTraceVerbosity(TraceLevel value)
	{
		TraceLogger.SetLevel(value);
	}

	public void DebugTag(string value)
	{
		Licensing.SetEncryptedData(value);
	}

	/// <summary>
	/// HTMLキャプチャ完了イベントのイベントハンドラを追加します。
	/// </summary>
	/// <param name="value">追加するイベントハンドラ</param>
	public void AddCompletedHandler(CompleteEventHandler value)
	{
		// Builds a combined delegate from the value just read and publishes it only if the field
		// still holds that value; otherwise CompareExchange returns the newer delegate and the
		// loop retries with it. When no handler is set yet, Delegate.Combine with null yields the
		// new handler alone.
		CompleteEventHandler expected;
		CompleteEventHandler current = completed;
		do
		{
			expected = current;
			CompleteEventHandler combined = (CompleteEventHandler) Delegate.Combine(expected, value);
			current = Interlocked.CompareExchange(ref completed, combined, expected);
		} while (current != expected);
	}
	/// <summary>
	/// HTMLキャプチャ完了イベントのイベントハンドラを削除します。
	/// </summary>
	/// <param name="value">削除するイベントハンドラ</param>
	public void RemoveCompletedHandler(CompleteEventHandler value)
	{
		// Same retry scheme as adding. Delegate.Remove returns null once the last handler is gone,
		// so the field goes back to null. Removing a handler that was never added leaves the list
		// unchanged and ends after one pass.
		CompleteEventHandler expected;
		CompleteEventHandler current = completed;
		do
		{
			expected = current;
			CompleteEventHandler removed = (CompleteEventHandler) Delegate.Remove(expected, value);
			current = Interlocked.CompareExchange(ref completed, removed, expected);
		} while (current != expected);
	} 
	#endregion

	#region キャプチャ設定

	/// <summary>
	/// Each pair in this region is a pass-through to the CaptureSettings instance, and what it
	/// stores is the settings call it makes. For example, GetUrl and SetUrl read and write the user
	/// agent, and GetUserAgent and SetUserAgent read and write the ready script.
	/// </summary>
	public Size GetContentSize()
	{
		return settings.GetViewportSize();
	}

	public void SetContentSize(Size value)
	{
		settings.SetViewportSize(value);
	}

	public string GetCaption()
	{
		return settings.GetReferer();
	}

	public void SetCaption(string value)
	{
		settings.SetReferer(value);
	}

	public byte[] GetData()
	{
		return settings.GetBody();
	}

	public void SetData(byte[] value)
	{
		settings.SetBody(value);
	}

	public string GetDescription()
	{
		return settings.GetHeaders();
	}

	public void SetDescription(string value)
	{
		settings.SetHeaders(value);
	}

	public CookieManager GetCookies()
	{
		return settings.GetCookies();
	}

	public string GetUrl()
	{
		return settings.GetUserAgent();
	}

	public void SetUrl(string value)
	{
		settings.SetUserAgent(value);
	}

	public Proxy GetProxy()
	{
		return settings.GetProxy();
	}

	public void SetProxy(Proxy value)
	{
		settings.SetProxy(value);
	}

	public Credential GetCredentials()
	{
		return settings.GetCredentials();
	}

	public void SetCredentials(Credential value)
	{
		settings.SetCredentials(value);
	}

	public string GetUserAgent()
	{
		return settings.GetReadyScript();
	}

	public void SetUserAgent(string value)
	{
		settings.SetReadyScript(value);
	}

	/// <summary>
	/// GetTimeout and SetTimeout map to the delay in milliseconds, and GetRetryCount and
	/// SetRetryCount map to the timeout in milliseconds.
	/// </summary>
	public int GetTimeout()
	{
		return settings.GetDelayMilliseconds();
	}

	public void SetTimeout(int value)
	{
		settings.SetDelayMilliseconds(value);
	}

	public int GetRetryCount()
	{
		return settings.GetTimeoutMilliseconds();
	}

	public void SetRetryCount(int value)
	{
		settings.SetTimeoutMilliseconds(value);
	}

	public float GetScale()
	{
		return settings.GetZoomFactor();
	}

	public void SetScale(float value)
	{
		settings.SetZoomFactor(value);
	}

	public Size GetMaxSize()
	{
		return settings.GetMaxSize();
	}

	public void SetMaxSize(Size value)
	{
		settings.SetMaxSize(value);
	}

	/// <summary>
	/// The boolean pairs map in order to force snap, ActiveX, Java, images, scripts, videos and
	/// cache.
	/// </summary>
	public bool GetIsEnabled()
	{
		return settings.GetForceSnap();
	}

	public void SetIsEnabled(bool value)
	{
		settings.SetForceSnap(value);
	}

	public bool GetShowBorder()
	{
		return settings.GetActiveXEnabled();
	}

	public void SetShowBorder(bool value)
	{
		settings.SetActiveXEnabled(value);
	}

	public bool GetAllowZoom()
	{
		return settings.GetJavaEnabled();
	}

	public void SetAllowZoom(bool value)
	{
		settings.SetJavaEnabled(value);
	}

	public bool GetAutoScroll()
	{
		return settings.GetImagesEnabled();
	}

	public void SetAutoScroll(bool value)
	{
		settings.SetImagesEnabled(value);
	}

	public bool GetIsVisible()
	{
		return settings.GetScriptsEnabled();
	}

	public void SetIsVisible(bool value)
	{
		settings.SetScriptsEnabled(value);
	}

	public bool GetKeepAlive()
	{
		return settings.GetVideosEnabled();
	}

	public void SetKeepAlive(bool value)
	{
		settings.SetVideosEnabled(value);
	}

	public bool GetUseCache()
	{
		return settings.GetCacheEnabled();
	}

	public void SetUseCache(bool value)
	{
		settings.SetCacheEnabled(value);
	}
	#endregion

	#region サムネイル

	/// <summary>
	/// These pairs read and write ThumbnailOptions properties directly, with no checks on the
	/// values.
	/// </summary>
	public Size GetThumbnailSize()
	{
		return thumbnail.ThumbSize;
	}

	public void SetThumbnailSize(Size value)
	{
		thumbnail.ThumbSize = value;
	}

	public ThumbFitMode GetThumbFit()
	{
		return thumbnail.FitMode;
	}

	public void SetThumbFit(ThumbFitMode value)
	{
		thumbnail.FitMode = value;
	}

	public Rectangle GetThumbBounds()
	{
		return thumbnail.Crop;
	}

	public void SetThumbBounds(Rectangle value)
	{
		thumbnail.Crop = value;
	}

	public Margin GetThumbMargin()
	{
		return thumbnail.Padding;
	}

	public void SetThumbMargin(Margin value)
	{
		thumbnail.Padding = value;
	}

	public Color GetBackgroundColor()
	{
		return thumbnail.Background;
	}

	public void SetBackgroundColor(Color value)
	{
		thumbnail.Background = value;
	}
	#endregion
	#region 関数
	protected virtual int HitTest(VisualElement select)
	{
		return 0;
	}
	protected virtual PointF GetAnchorPoint(VisualElement select, int index)
	{
		return new PointF();
	}
	/// <summary>
	/// Builds a 7 by 7 square that starts 3 units left of and above the anchor. For example, an
	/// anchor at (10,20) gives the rectangle (7,17,7,7), spanning x 7 to 14 and y 17 to 24.
	/// </summary>
	protected virtual Region CreateHitRegion(VisualElement select, int index)
	{
		PointF anchor = GetAnchorPoint(select, index);
		return new Region(new RectangleF(anchor.X - 3.0F, anchor.Y - 3.0F, 7.0F, 7.0F));
	}
	protected virtual void OnPointPlaced(VisualElement select, int index, PointF pointf)
	{
	}
	public virtual void PaintOverlay(VisualElement select, PaintEventArgs env)
	{
	}
	public virtual void TrackMouseDown(MouseEventArgs env)
	{
		lastClickPoint = env.Location;
		lastMovePoint = env.Location;
	}
	public virtual void TrackMouseMove(MouseEventArgs env)
	{
		lastClickPoint = env.Location;
	}
	public virtual void HandleMouseLeave(MouseEventArgs env)
	{
	}
	public abstract void ProcessMouseInput(MouseEventArgs env);
	/// <summary>
	/// Limits each coordinate to the range 0 to the host's width or height, with both ends
	/// included. On a 200 by 100 host, (-5,150) becomes (0,100).
	/// </summary>
	protected Point ClampToBounds(Point point)
	{
		Point clamped = point;
		if (clamped.X < 0) clamped.X = 0;
		if (clamped.Y < 0) clamped.Y = 0;
		if (clamped.X > host.Width) clamped.X = host.Width;
		if (clamped.Y > host.Height) clamped.Y = host.Height;
		return clamped;
	}
	public virtual void OnShown(EventArgs env)
	{
	}
	public virtual void OnHidden(EventArgs env)
	{
	}
	public virtual void OnReset(EventArgs env)
	{
	}
	#endregion
	#endregion
}
/// <summary>
/// Treats its children as one item: drawing, bounds and clip region are all gathered by walking the
/// child cursor.
/// </summary>
internal class CompositeElement : CanvasItem
{
	public override void DrawContent(PaintEventArgs env)
	{
		ShapeCursor cursor = GetChildren().GetCursor();
		try
		{
			while (cursor.Advance())
			{
				CanvasItem child = (CanvasItem)cursor.GetCurrent();
				// Saving and restoring the graphics state around each child stops a transform or
				// clip set by one child from affecting the next.
				GraphicsState state = env.Graphics.Save();
				child.DrawContent(env);
				env.Graphics.Restore(state);
			}
		}
		finally
		{
			// Disposing in finally releases the cursor even when a child throws partway through
			// the walk.
			IDisposable disposable = cursor as IDisposable;
			if (disposable != null)
			{
				disposable.Dispose();
			}
		}
	}
	public override ElementKind3 GetKind()
	{
		return ElementKind3.Default;
	}
	/// <summary>
	/// Unions the bounds of all children. For children (10,10,5,5) and (20,0,5,5) the result is
	/// (10,0,15,15). With no children it returns an empty rectangle at the origin.
	/// </summary>
	public override RectangleF GetBounds()
	{
		RectangleF rect = new RectangleF(0, 0, 0, 0);
		bool first = true;
		ShapeCursor cursor = GetChildren().GetCursor();
		try
		{
			while (cursor.Advance())
			{
				CanvasItem child = (CanvasItem)cursor.GetCurrent();
				// The first child's bounds are used as they are, because a union with the starting
				// (0,0,0,0) would pull the origin into the result.
				rect = first ? child.GetBounds() : RectangleF.Union(rect, child.GetBounds());
				first = false;
			}
		}
		finally
		{
			IDisposable disposable = cursor as IDisposable;
			if (disposable != null)
			{
				disposable.Dispose();
			}
		}
		return rect;
	}
	/// <summary>
	/// This starts from an empty Region and unions each child's clip region into it.
	/// </summary>
	public override Region GetClipRegion()
	{
		Region rgn = new Region();
		// A Region built with no arguments is infinite, so it must be emptied first. Otherwise
		// every union would stay infinite. With no children the result stays empty.
		rgn.MakeEmpty();
		ShapeCursor cursor = GetChildren().GetCursor();
		try
		{
			while (cursor.Advance())
			{
				CanvasItem child = (CanvasItem)cursor.GetCurrent();
				rgn.Union(child.GetClipRegion());
			}
		}
		finally
		{
			IDisposable disposable = cursor as IDisposable;
			if (disposable != null)
			{
				disposable.Dispose();
			}
		}
		return rgn;
	}
}
/// <summary>
/// Holds one Node and gives a fresh ItemCursor2 over it on each call, so each view walks the node
/// on its own.
/// </summary>
internal sealed class ViewFactory
{
	private Node node;
	public ViewFactory(Node value)
	{
		node = value;
	}

	public ItemCursor2 CreateView()
	{
		return new ItemCursor2(node);
	}
}
#region SvgPathParser2
internal sealed class SvgPathParser2
{
	/// <summary>
	/// Set to true after a cubic segment and false after a quadratic one. It is static, so its
	/// value carries over between AppendSvgPath calls.
	/// </summary>
	private static bool blnRelativeBezier;

	/// <summary>
	/// Returns false only for null data. Otherwise it appends every command to gpath and returns
	/// true, or throws ArgumentException at the first command letter it does not handle, leaving
	/// the segments added so far in the path.
	/// </summary>
	public static bool AppendSvgPath(string pathData, GraphicsPath gpath)
	{
		if (pathData == null) return false;
		Single[] Para = new Single[8];
		NumberLexer cpp = new NumberLexer(pathData);
		PointF cpoint = new PointF(0.0F, 0.0F);
		// StartFigure adds no point, so this flag stops the next command from replacing the move
		// target with the path's old last point.
		bool moved = false;
		while (cpp.Advance())
		{
			// The current point is taken from the end of the path before each command, so every
			// segment continues from where the last one ended, unless a move command set it.
			if (gpath.PointCount > 0 && !moved)
			{
				cpoint = gpath.GetLastPoint();
			}
			moved = false;
			// The letter chooses the command. Uppercase letters take absolute coordinates, and
			// lowercase letters add their numbers to the current point. The first number is read
			// with GetValue and the rest with ReadValue.
			char order = cpp.GetExponentChar();
			switch (order)
			{
				case 'C':	// absolute Bezier to 
					Para[0] = cpp.GetValue();
					for (int i = 1; i < 6; i++)
					{
						Para[i] = cpp.ReadValue(order);
					}
					SvgPathParser2.DrawBezier(gpath, cpoint.X, cpoint.Y, Para[0], Para[1], Para[2], Para[3], Para[4], Para[5]);
					break;
				case 'L':	// absolute line to
					Para[0] = cpp.GetValue();
					Para[1] = cpp.ReadValue(order);
					gpath.AddLine(cpoint.X, cpoint.Y, Para[0], Para[1]);
					break;
				case 'A':	// absolute arc to
					Para[0] = cpp.GetValue();
					for (int i = 1; i < 7; i++)
					{
						Para[i] = cpp.ReadValue(order);
					}
					// The two flag values are truncated to int, and the last two numbers are the
					// arc's end point.
					ArcPathBuilder.AddArcPath(gpath, cpoint.X, cpoint.Y,
						Para[0], Para[1], Para[2], (int)Para[3], (int)Para[4], Para[5], Para[6]);
					break;
				case 'B':	// Free BezierTo
					// This letter, and likewise R, U, N, O, P, their lowercase forms and any
					// unknown letter, throws with a message taken from the string table.
					throw new ArgumentException(StringTable.ResolveString(-1508994350));
				case 'M':	// absolute move to
					cpoint.X = cpp.GetValue();
					cpoint.Y = cpp.ReadValue(order);
					// Starting a new figure means the next segment is not joined to the previous
					// figure.
					gpath.StartFigure();
					moved = true;
					break;
				case 'Q':	// absolute curv. line to
					Para[0] = cpp.GetValue();
					for (int i = 1; i < 4; i++)
					{
						Para[i] = cpp.ReadValue(order);
					}
					SvgPathParser2.DrawQuadraticBezier (gpath, cpoint.X, cpoint.Y,
						Para[0], Para[1], Para[2], Para[3]);
					break;
				case 'R':
					throw new ArgumentException(StringTable.ResolveString(-1508994350));
				// Only the end point is given, so the four-argument overload works out the control
				// point from the previous segment.
				case 'T':	// absolute curv. line to with control point
					Para[0] = cpp.GetValue();
					Para[1] = cpp.ReadValue(order);
					SvgPathParser2.DrawQuadraticBezier(gpath, cpoint.X, cpoint.Y, Para[0], Para[1]);
					break;
				case 'H':
					Para[0] = cpp.GetValue();
					// H and V change one coordinate and keep the other from the current point.
					gpath.AddLine(cpoint.X, cpoint.Y, Para[0], cpoint.Y);
					break;
				case 'V':
					Para[0] = cpp.GetValue();
					gpath.AddLine(cpoint.X, cpoint.Y, cpoint.X, Para[0]);
					break;
				case 'S':	// absolut smooth bezier to
					Para[0] = cpp.GetValue();
					for (int i = 1; i < 4; i++)
					{
						Para[i] = cpp.ReadValue(order);
					}
					SvgPathParser2.DrawSmoothBezier(gpath, cpoint.X, cpoint.Y, Para[0], Para[1], Para[2], Para[3]);
					break;
				case 'U':
					throw new ArgumentException(StringTable.ResolveString(-1508994350));
				case 'N':
				case 'O':
				case 'P':
					throw new ArgumentException(StringTable.ResolveString(-1508994350));
				case 'Z':
					// After closing, the next command takes the path's last point as its start.
					gpath.CloseFigure();
					break;
				case 'm':	// relative move to
					// Offsets are added to the current point. From (10,10), "m 5 -2" moves to
					// (15,8).
					cpoint.X += cpp.GetValue();
					cpoint.Y += cpp.ReadValue(order);
					gpath.StartFigure();
					moved = true;
					break;
				case 'l':	// relative line to
					Para[0] = cpp.GetValue();
					Para[1] = cpp.ReadValue(order);
					gpath.AddLine(cpoint.X, cpoint.Y, cpoint.X + Para[0], cpoint.Y + Para[1]);
					break;
				case 'c':	// relative cubic bezier
					Para[0] = cpp.GetValue();
					for (int i = 1; i < 6; i++)
					{
						Para[i] = cpp.ReadValue(order);
					}
					SvgPathParser2.DrawBezier(gpath, cpoint.X, cpoint.Y,
						cpoint.X + Para[0], cpoint.Y + Para[1],
						cpoint.X + Para[2], cpoint.Y + Para[3],
						cpoint.X + Para[4], cpoint.Y + Para[5]);
					break;
				case 'a':	// relative arc to
					Para[0] = cpp.GetValue();
					for (int i = 1; i < 7; i++)
					{
						Para[i] = cpp.ReadValue(order);
					}
					// Only the end point is made relative here; the radii, rotation and flags are
					// passed as they were read.
					ArcPathBuilder.AddArcPath(gpath, cpoint.X, cpoint.Y,
						Para[0], Para[1], Para[2], (int)Para[3], (int)Para[4],
						cpoint.X + Para[5], cpoint.Y + Para[6]);
					break;
				case 'b':
					throw new ArgumentException(StringTable.ResolveString(-1508994350));
				case 'q':	// relative curve
					Para[0] = cpp.GetValue();
					for (int i = 1; i < 4; i++)
					{
						Para[i] = cpp.ReadValue(order);
					}
					SvgPathParser2.DrawQuadraticBezier(gpath, cpoint.X, cpoint.Y,
						cpoint.X + Para[0], cpoint.Y + Para[1],
						cpoint.X + Para[2], cpoint.Y + Para[3]);
					break;
				case 'r':
					throw new ArgumentException(StringTable.ResolveString(-1508994350));
				case 't':	// relative curve with last control point
					Para[0] = cpp.GetValue();
					Para[1] = cpp.ReadValue(order);
					SvgPathParser2.DrawQuadraticBezier(gpath, cpoint.X, cpoint.Y, cpoint.X + Para[0], cpoint.Y + Para[1]);
					break;
				case 'h':
					Para[0] = cpp.GetValue();
					gpath.AddLine(cpoint.X, cpoint.Y, cpoint.X + Para[0], cpoint.Y);
					break;
				case 'v':
					Para[0] = cpp.GetValue();
					gpath.AddLine(cpoint.X, cpoint.Y, cpoint.X, cpoint.Y + Para[0]);
					break;
				case 's':
					Para[0] = cpp.GetValue();
					for (int i = 1; i < 4; i++)
					{
						Para[i] = cpp.ReadValue(order);
					}
					SvgPathParser2.DrawSmoothBezier(gpath, cpoint.X, cpoint.Y,
						cpoint.X + Para[0], cpoint.Y + Para[1],
						cpoint.X + Para[2], cpoint.Y + Para[3]);
					break;
				case 'u':
					throw new ArgumentException(StringTable.ResolveString(-1508994350));
				case 'n':
				case 'o':
				case 'p':
					throw new ArgumentException(StringTable.ResolveString(-1508994350));
				case 'z':
					gpath.CloseFigure();
					break;
				default:
					throw new ArgumentException(StringTable.ResolveString(-1508994350));
			}
		}
		return true;
	}
	private static void DrawBezier(
		GraphicsPath p,
		Single x1, Single y1,
		Single x2, Single y2,//コントロール
		Single x3, Single y3,//コントロール
		Single x4, Single y4)
	{

		p.AddBezier(x1, y1, x2, y2, x3, y3, x4, y4);
		SvgPathParser2.blnRelativeBezier = true;
	}
	/// <summary>
	/// When the previous segment was a cubic, the first control point is the previous second
	/// control point reflected through the current point. For example, a control at (4,6) and a
	/// current point at (10,10) give (16,14). Otherwise the first control is the current point
	/// itself. A point type of 3 marks a Bezier point in GDI+ path data.
	/// </summary>
	private static void DrawSmoothBezier(GraphicsPath p, Single x1, Single y1, Single x3, Single y3, Single x4, Single y4)
	{
		Single x2 = x1;
		Single y2 = y1;
		PathData pd = p.PathData;
		if (SvgPathParser2.blnRelativeBezier && pd.Points.Length > 0 && pd.Types[pd.Points.Length - 1] == 3)
		{
			PointF a = pd.Points[pd.Points.Length - 2];

			x2 = 2 * x1 - a.X;
			y2 = 2 * y1 - a.Y;
		}
		SvgPathParser2.DrawBezier(p, x1, y1, x2, y2, x3, y3, x4, y4);
	}
	private static void DrawQuadraticBezier(GraphicsPath p,
		Single x1, Single y1,
		Single x2, Single y2,
		Single x3, Single y3)
	{
		ArcPathBuilder.AddQuadraticBezier(p, x1, y1, x2, y2, x3, y3);
		// Clearing the flag lets a following T command know that the last curve was quadratic.
		SvgPathParser2.blnRelativeBezier = false;
	}
	private static void DrawQuadraticBezier(GraphicsPath p, float xc, float yc, float xn, float yn)
	{
		float cpx = xc;
		float cpy = yc;
		PathData pd = p.PathData;
		// The expression (3b - a)/2 undoes the usual two-thirds conversion of a quadratic to a
		// cubic and recovers the quadratic control point, which is then reflected through the
		// current point. With a = (10,10) and b = (8,6) this gives (7,4), and reflecting it gives
		// (13,16). If there is no such curve, the control point is the current point.
		if (!SvgPathParser2.blnRelativeBezier && pd.Points.Length > 0 && pd.Types[pd.Points.Length - 1] == 3)
		{
			PointF a = pd.Points[pd.Points.Length - 1];
			PointF b = pd.Points[pd.Points.Length - 2];

			cpx = (3 * b.X - a.X) / 2;
			cpy = (3 * b.Y - a.Y) / 2;
			cpx = 2 * xc - cpx;
			cpy = 2 * yc - cpy;
		}
		DrawQuadraticBezier(p, xc, yc, cpx, cpy, xn, yn);
	}
}
#endregion
