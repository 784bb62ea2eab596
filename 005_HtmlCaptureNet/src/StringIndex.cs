/*
 * Keeps a static pool that assigns each distinct string a 1-based number and returns it on
 * request, and provides an abstract base for page items whose accessors forward to one
 * CaptureSettings and one ThumbnailOptions per item. The pool uses a Hashtable for lookups by
 * string and an ArrayList for lookups by number, so the two must always be updated together, which
 * only GetIndex does. The static constructor fills the pool before first use from
 * StringTable.ResolveString, following the order of registeredKeys. PageItemBase keeps the host
 * surface and the press and drag points for mouse handling, and builds hit regions for derived
 * items. Its completion handlers are added and removed with a lock-free compare-and-swap loop.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Syteren.HtmlCaptureNet;


	//--------------------------------------------------------------------------
	/// <summary>
	/// 文字列とインデックス番号を関連付けるプール クラスです。
	/// </summary>
	internal sealed class StringIndex
	{
		private IBrowser draw;
		Status prog;
		Bitmap image;
		Bitmap thumb;
		/// <summary>
		/// Maps each pooled string to its 1-based number. A string appears here exactly when it
		/// also appears in badreferer2.
		/// </summary>
		static Hashtable badreferer = new Hashtable();  // key=文字列,Value=index
		/// <summary>
		/// Holds the pooled strings in number order, so the string numbered n sits at position n -
		/// 1.
		/// </summary>
		static ArrayList badreferer2 = new ArrayList();

		// 起動時に登録する文字列テーブルのキー（登録順）
		static readonly int[] registeredKeys =
		{
			-1508994503, -1508993568, -1508994527, -1508993641, -1508994090,
			-1508993640, -1508993570, -1508994085, -1508993650, -1508994097,
			-1508994054, -1508993770, -1508994071, -1508993613, -1508994146,
			-1508993628, -1508993622, -1508994164, -1508993701, -1508994117,
			-1508994132, -1508993716, -1508994224, -1508994233, -1508994230,
			-1508994177, -1508994196, -1508994288, -1508993577, -1508994278,
			-1508993674, -1508994132, -1508993594, -1508994252, -1508994265,
			-1508995882, -1508995903, -1508995843, -1508995857, -1508995938,
			-1508995958, -1508993158, -1508993176, -1508993228, -1508993224,
			-1508993233, -1508994851, -1508995911, -1508995922, -1508996001,
			-1508996018, -1508995974, -1508996079, -1508996093, -1508996035,
			-1508996050, -1508995621, -1508995637, -1508995611, -1508995690,
			-1508995699, -1508995656, -1508995669, -1508995772, -1508995727,
			-1508995732, -1508995809, -1508995831, -1508995781, -1508995369,
			-1508995385, -1508995343, -1508993276, -1508993268, -1508994584,
			-1508995057, -1508995018, -1508993210, -1508993196, -1508993185,
			-1508994612, -1508994569, -1508994562, -1508994591, -1508994672,
			-1508995354, -1508995351, -1508994761, -1508995440, -1508995454,
			-1508995407, -1508995411, -1508995515, -1508995466, -1508995463,
			-1508995488, -1508995555, -1508995529, -1508995540, -1508995112,
			-1508995128, -1508995103, -1508995181, -1508995196, -1508995191,
			-1508995141, -1508995244, -1508995237, -1508995252, -1508995208,
			-1508995308, -1508995304, -1508995326, -1508995276, -1508995266,
			-1508995296, -1508996906, -1508996928, -1508996880, -1508996895,
			-1508996972, -1508996987, -1508996940, -1508996935, -1508996960,
			-1508996949, -1508997032, -1508997045, -1508996997, -1508997012,
			-1508997090, -1508997106, -1508997081, -1508996656, -1508996669,
			-1508996612, -1508996626, -1508996712, -1508996725, -1508996703,
			-1508996781, -1508996786, -1508996741, -1508996842, -1508996858,
			-1508996802, -1508996821, -1508996412, -1508996353, -1508996374,
			-1508996478, -1508996433, -1508996530, -1508996484, -1508996498,
			-1508996589, -1508996601, -1508996598, -1508996552, -1508996567,
			-1508993690, -1508996136, -1508993770, -1508996152, -1508996098,
			-1508996202, -1508996219, -1508996169, -1508996189, -1508996258,
			-1508996279, -1508996230, -1508996335, -1508996341, -1508997931,
			-1508997951, -1508997889, -1508997920, -1508997987, -1508998003,
			-1508994054, -1508997957, -1508997974, -1508998075, -1508998026,
			-1508998036, -1508998125, -1508998136, -1508998112, -1508997665,
			-1508997643, -1508997651, -1508997736, -1508997707
		};

		CaptureSettings settings = new CaptureSettings();
		ThumbnailOptions thumbOptions = new ThumbnailOptions();


		//--------------------------------------------------------------------------
		/// <summary>
		/// 文字列テーブルの文字列を登録順にプールへ登録します。
		/// </summary>
		static StringIndex()
		{
			// GetIndex returns 0 for null without storing anything, so the pool is still empty
			// when the loop starts and the first resolved string gets number 1.
			Register(0, null);  // これは捨てられます
			// The number a string ends up with is the count of distinct strings pooled so far, not
			// the i + 1 passed along, because Register ignores its id. If two keys resolve to the
			// same string, the second key adds nothing and every later string's number is one
			// lower than its i + 1. A null result is likewise skipped.
			for (int i = 0; i < registeredKeys.Length; i++)
				Register(i + 1, StringTable.ResolveString(registeredKeys[i]));
		} // static StringIndex


		//--------------------------------------------------------------------------
		public StringIndex()
		{
		} // StringIndex


		//--------------------------------------------------------------------------
		/// <summary>
		/// 指定したインデックスに関連付けられた文字列を返します。
		/// ※インデックスが存在しない場合はnullが返ります
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
        public static string GetString(int index)
        {
            // Zero and negative numbers are never assigned, because GetIndex uses 0 only for a
            // null string.
            if (index <= 0)
                return null;

            // Numbers run from 1 to Count. For example, with two strings pooled, 3 returns null
            // instead of throwing from the ArrayList indexer.
            if (index > badreferer2.Count)
                return null;

            // With "a" and "b" pooled, GetString(2) reads position 1 and returns "b".
            return (string)badreferer2[index - 1];  // -1は必須（インデックスは1データ少ない値になる）
        } // GetString


		//--------------------------------------------------------------------------
		/// <summary>
		/// 文字列と番号を関連付けます。
		/// 既に登録されている場合はその番号を返します。
		/// </summary>
		/// <param name="str"></param>
		/// <returns></returns>
        public static int GetIndex(string str)
        {
            // Null is never stored. It always maps to 0, which GetString turns back into null.
            if (str == null)
                return 0;

            // A duplicate returns its existing number, so repeated calls with the same text are
            // stable and do not grow the pool.
            if (badreferer.Contains(str))  // 既が登録されている場合
                return (int)badreferer[str];

            // 新規
            badreferer2.Add(str);  // index順に登録する
            // The number is read after Add, so the first new string gets 1. For example, adding
            // "x" to an empty pool makes Count 1, stores "x" -> 1 in the Hashtable and returns 1.
            int ri = badreferer2.Count;  // 登録件数の個数＝インデックス値
            badreferer.Add(str, ri);
            return ri;
        } // GetIndex


		//--------------------------------------------------------------------------
		/// <summary>
		/// 文字列をプールへ登録します。
		/// </summary>
		/// <param name="id"></param>
		/// <param name="str"></param>
		private static void Register(int id, string str)
		{
			// The returned number is discarded, and id plays no part in which number the string
			// receives.
			GetIndex(str);
		} // Register

	} // class StringIndex


	//--------------------------------------------------------------------------
	/// <summary>
	/// ページ項目のベースクラスです。
	/// </summary>
	internal abstract class PageItemBase
	{
		/// <summary>
		/// Not set anywhere in this class, so its value comes from derived classes.
		/// </summary>
		protected int pageIndex;
		/// <summary>
		/// Surface supplied at construction. ClampToPage reads its Width and Height, so it must not
		/// be null when clamping is used.
		/// </summary>
		protected DesignSurface host;
		private IBrowser draw;
		private Status prog;
		private Bitmap image;
		private Bitmap thumb;
		/// <summary>
		/// Multicast delegate changed only through the Interlocked loops in AddCompleteHandler and
		/// RemoveCompleteHandler. It is null while no handler is registered.
		/// </summary>
		private CompleteEventHandler complete;

		/// <summary>
		/// Every concrete page item must supply its own mouse-down handling. This is separate from
		/// the virtual OnMouseDown, which only records positions.
		/// </summary>
		public abstract void HandleMouseDown(MouseEventArgs e);

		/// <summary>
		/// Location of the last mouse press, overwritten again on mouse up.
		/// </summary>
		protected Point pressPoint = new Point();
		/// <summary>
		/// Set to the press location on mouse down. This class does not change it afterwards.
		/// </summary>
		protected Point dragPoint = new Point();
		/// <summary>
		/// Per-item capture options behind most of the Get/Set pairs below. Each item starts with a
		/// fresh CaptureSettings.
		/// </summary>
		CaptureSettings settings = new CaptureSettings();
		/// <summary>
		/// Per-item thumbnail options, kept apart from settings and read and written by the
		/// thumbnail size, fit mode, crop, margin and back color accessors.
		/// </summary>
		ThumbnailOptions thumbOptions = new ThumbnailOptions();

		
		//--------------------------------------------------------------------------
		public PageItemBase(DesignSurface host)
		{
			this.host = host;
		} // PageItemBase


		//--------------------------------------------------------------------------
		/// <summary>
		/// トレース・レベルを取得します
		/// </summary>
		/// <returns></returns>
		public System.Diagnostics.TraceLevel GetTraceLevel()
		{
			// Reads the level from the static TraceLogger rather than from this item, so it is not
			// stored per instance.
			return TraceLogger.GetLevel();
		} // GetTraceLevel

		
		//--------------------------------------------------------------------------
		/// <summary>
		/// トレース・レベルを設定します
		/// </summary>
		/// <param name="a"></param>
		public void SetTraceLevel(System.Diagnostics.TraceLevel a)
		{
			// Writes to TraceLogger, not to any field of this item.
			TraceLogger.SetLevel(a);
		} // SetTraceLevel

		
		//--------------------------------------------------------------------------
		public void LogMessage(string str)
		{
			// Passes the string unchanged to Licensing.SetEncryptedData. This class writes nothing
			// itself.
			Licensing.SetEncryptedData(str);
		} // LogMessage


		//--------------------------------------------------------------------------
		/// <summary>
		/// ハンドラを登録する
		/// </summary>
		/// <param name="handler"></param>
		public void AddCompleteHandler(CompleteEventHandler handler)
		{
			// Lock-free add: take a snapshot of the field, build the combined delegate, and
			// publish it only if the field still holds the snapshot.
			CompleteEventHandler oldHandler, assumedHandler;
			do
			{
				oldHandler = this.complete;
				assumedHandler = oldHandler;
				// Delegate.Combine with a null snapshot returns just the new handler, so the first
				// registration needs no special case.
				CompleteEventHandler newHandler = (CompleteEventHandler)Delegate.Combine(assumedHandler, handler);
				// CompareExchange returns the value that was in the field. If another thread
				// replaced it after the snapshot, that value differs from assumedHandler and the
				// loop retries with the fresh value, so no concurrent registration is lost.
				oldHandler = System.Threading.Interlocked.CompareExchange(ref this.complete, newHandler, assumedHandler);
			} while (oldHandler != assumedHandler);

		} // AddCompleteHandler


		//--------------------------------------------------------------------------
		/// <summary>
		/// 登録したハンドラを削除する
		/// </summary>
		/// <param name="handler"></param>
		public void RemoveCompleteHandler(CompleteEventHandler handler)
		{
			// Same compare-and-swap loop as AddCompleteHandler, so concurrent adds and removes do
			// not overwrite each other.
			CompleteEventHandler oldHandler, assumedHandler;
			do
			{
				oldHandler = this.complete;
				assumedHandler = oldHandler;
				// Delegate.Remove takes out the last matching entry. It returns the list unchanged
				// when the handler is absent, and null when the last handler is removed.
				CompleteEventHandler newHandler = (CompleteEventHandler)Delegate.Remove(assumedHandler, handler);
				oldHandler = System.Threading.Interlocked.CompareExchange(ref this.complete, newHandler, assumedHandler);
			} while (oldHandler != assumedHandler);

		} // RemoveCompleteHandler



		//--------------------------------------------------------------------------
		/// <summary>
		/// ビューポートのサイズを取得します。
		/// </summary>
		/// <returns></returns>
		public System.Drawing.Size GetSize()
		{
			// Viewport size held in this item's settings.
			return settings.GetViewportSize();
		} // GetSize


		//--------------------------------------------------------------------------
		/// <summary>
		/// ビューポートのサイズを設定します。
		/// </summary>
		/// <param name="size"></param>
		public void SetSize(Size size)
		{
			settings.SetViewportSize(size);
		} // SetSize


		//--------------------------------------------------------------------------
		public string GetTitle()
		{
			// Returns the referer value stored in settings.
			return settings.GetReferer();
		} // GetTitle


		//--------------------------------------------------------------------------
		public void SetTitle(string str)
		{
			// Stores the string as the referer in settings, the value GetTitle reads back.
			settings.SetReferer(str);
		} // SetTitle


		//--------------------------------------------------------------------------
		public byte[] GetData()
		{
			// Returns the body byte array held by settings.
			return settings.GetBody();
		} // GetData


		//--------------------------------------------------------------------------
		/// <summary>
		/// 
		/// </summary>
		/// <param name="img"></param>
		public void SetData(byte [] img)
		{
			settings.SetBody(img);
		} // SetData


		//--------------------------------------------------------------------------
		public string GetUrl()
		{
			// Returns the headers string stored in settings.
			return settings.GetHeaders();
		} // GetUrl


		//--------------------------------------------------------------------------
		public void SetUrl(string str)
		{
			// Stores the string as the headers in settings, read back by GetUrl.
			settings.SetHeaders(str);
		} // SetUrl


		//--------------------------------------------------------------------------
		/// <summary>
		/// Cookie 管理オブジェクトの参照を取得します
		/// </summary>
		/// <returns></returns>
		public CookieManager GetCookies()
		{
			// Returns the CookieManager that settings holds, not one created here.
			return settings.GetCookies();
		} // GetCookies


		//--------------------------------------------------------------------------
		/// <summary>
		/// 参照元を取得します。
		/// </summary>
		/// <returns></returns>
		public string GetReferrer()
		{
			// Returns the user-agent value stored in settings.
			return settings.GetUserAgent();
		} // GetReferrer


		//--------------------------------------------------------------------------
		/// <summary>
		/// 参照元を設定します。
		/// </summary>
		/// <param name="referer"></param>
		public void SetReferrer(string referer)
		{
			// Stores the value as the user agent in settings, the same value GetReferrer returns.
			settings.SetUserAgent(referer);
		} // SetReferrer


		//--------------------------------------------------------------------------
		/// <summary>
		/// プロキシ オブジェクトの参照を取得します
		/// </summary>
		/// <returns></returns>
		public Proxy GetProxy()
		{
			return settings.GetProxy();
		} // GetProxy


		//--------------------------------------------------------------------------
		/// <summary>
		/// プロキシ オブジェクトの参照を設定します
		/// </summary>
		/// <param name="prx"></param>
		public void SetProxy(Proxy prx)
		{
			settings.SetProxy(prx);
		} // SetProxy


		//--------------------------------------------------------------------------
		/// <summary>
		/// 資格情報オブジェクトの参照を取得します
		/// </summary>
		/// <returns></returns>
		public Credential GetCredential()
		{
			return settings.GetCredentials();
		} // GetCredential


		//--------------------------------------------------------------------------
		/// <summary>
		/// 資格情報オブジェクトの参照を設定します
		/// </summary>
		/// <param name="cred"></param>
		public void SetCredential(Credential cred)
		{
			settings.SetCredentials(cred);
		} // SetCredential


		//--------------------------------------------------------------------------
		public string GetUserAgent()
		{
			// Returns the ready-script string stored in settings.
			return settings.GetReadyScript();
		} // GetUserAgent


		//--------------------------------------------------------------------------
		public void SetUserAgent(string str)
		{
			// Stores the string as the ready script in settings, read back by GetUserAgent.
			settings.SetReadyScript(str);
		} // SetUserAgent


		//--------------------------------------------------------------------------
		public int GetTimeout()
		{
			// Timeout is kept in milliseconds by settings.
			return settings.GetTimeoutMilliseconds();
		} // GetTimeout


		//--------------------------------------------------------------------------
		public void SetTimeout(int id)
		{
			// The value is passed through as milliseconds.
			settings.SetTimeoutMilliseconds(id);
		} // SetTimeout


		//--------------------------------------------------------------------------
		public int GetDelay()
		{
			// Delay is kept in milliseconds by settings.
			return settings.GetDelayMilliseconds();
		} // GetDelay


		//--------------------------------------------------------------------------
		public void SetDelay(int t)
		{
			settings.SetDelayMilliseconds(t);
		} // SetDelay


		//--------------------------------------------------------------------------
		/// <summary>
		/// 拡大率を取得します。
		/// </summary>
		/// <returns></returns>
		public float GetScale()
		{
			// Zoom factor held in settings.
			return settings.GetZoomFactor();
		} // GetScale


		//--------------------------------------------------------------------------
		/// <summary>
		/// 拡大率を設定します。
		/// </summary>
		/// <param name="t"></param>
		public void SetScale(float t)
		{
			settings.SetZoomFactor(t);
		} // SetScale


		//--------------------------------------------------------------------------
		/// <summary>
		/// 最小サイズを取得します。
		/// </summary>
		/// <returns></returns>
		public Size GetViewSize()
		{
			// Returns the maximum size held in settings.
			return settings.GetMaxSize();
		} // GetViewSize


		//--------------------------------------------------------------------------
		/// <summary>
		/// 最小サイズを設定します。
		/// </summary>
		/// <param name="size"></param>
		public void SetViewSize(Size size)
		{
			// Stores the size as settings' maximum size.
			settings.SetMaxSize(size);
		} // SetViewSize


		//--------------------------------------------------------------------------
		public bool GetOption1()
		{
			// The seven option pairs map to force-snap, ActiveX, Java, images, scripts, videos and
			// cache in that order, each read from and written to settings.
			return settings.GetForceSnap();
		} // GetOption1


		//--------------------------------------------------------------------------
		public void SetOption1(bool b)
		{
			settings.SetForceSnap(b);
		} // SetOption1


		//--------------------------------------------------------------------------
		public bool GetOption2()
		{
			return settings.GetActiveXEnabled();
		} // GetOption2


		//--------------------------------------------------------------------------
		public void SetOption2(bool b)
		{
			settings.SetActiveXEnabled(b);
		} // SetOption2


		//--------------------------------------------------------------------------
		public bool GetOption3()
		{
			return settings.GetJavaEnabled();
		} // GetOption3


		//--------------------------------------------------------------------------
		public void SetOption3(bool b)
		{
			settings.SetJavaEnabled(b);
		} // SetOption3


		//--------------------------------------------------------------------------
		public bool GetOption4()
		{
			return settings.GetImagesEnabled();
		} // GetOption4


		//--------------------------------------------------------------------------
		public void SetOption4(bool b)
		{
			settings.SetImagesEnabled(b);
		} // SetOption4

		//--------------------------------------------------------------------------
		public bool GetOption5()
		{
			return settings.GetScriptsEnabled();
		} // GetOption5


		//--------------------------------------------------------------------------
		public void SetOption5(bool b)
		{
			settings.SetScriptsEnabled(b);
		} // SetOption5


		//--------------------------------------------------------------------------
		public bool GetOption6()
		{
			return settings.GetVideosEnabled();
		} // GetOption6


		//--------------------------------------------------------------------------
		public void SetOption6(bool b)
		{
			settings.SetVideosEnabled(b);
		} // SetOption6


		//--------------------------------------------------------------------------
		public bool GetOption7()
		{
			return settings.GetCacheEnabled();
		} // GetOption7


		//--------------------------------------------------------------------------
		public void SetOption7(bool b)
		{
			settings.SetCacheEnabled(b);
		} // SetOption7


		//--------------------------------------------------------------------------
		/// <summary>
		/// サムネール画像のサイズを取得します
		/// </summary>
		/// <returns></returns>
		public Size GetThumbSize()
		{
			// Thumbnail values come from thumbOptions, not settings.
			return this.thumbOptions.ThumbSize;
		} // GetThumbSize


		//--------------------------------------------------------------------------
		/// <summary>
		/// サムネール画像のサイズを設定します
		/// </summary>
		/// <param name="size"></param>
		public void SetThumbSize(Size size)
		{
			this.thumbOptions.ThumbSize = size;
		} // SetThumbSize


		//--------------------------------------------------------------------------
		public ThumbFitMode GetFitMode()
		{
			return this.thumbOptions.FitMode;
		} // GetFitMode


		//--------------------------------------------------------------------------
		public void SetFitMode(ThumbFitMode w)
		{
			this.thumbOptions.FitMode = w;
		} // SetFitMode


		//--------------------------------------------------------------------------
		/// <summary>
		/// 切り取る範囲を取得します
		/// </summary>
		/// <returns></returns>
		public Rectangle GetThumbBounds()
		{
			return this.thumbOptions.Crop;
		} // GetThumbBounds


		//--------------------------------------------------------------------------
		/// <summary>
		/// 切り取る範囲を設定します
		/// </summary>
		/// <param name="r"></param>
		public void SetThumbBounds(Rectangle r)
		{
			this.thumbOptions.Crop = r;
		} // SetThumbBounds


		//--------------------------------------------------------------------------
		/// <summary>
		/// サムネール画像の余白を取得します。
		/// </summary>
		/// <returns></returns>
		public Margin GetMargin()
		{
			return this.thumbOptions.Padding;
		} // GetMargin


		//--------------------------------------------------------------------------
		/// <summary>
		/// サムネール画像の余白を設定します。
		/// </summary>
		/// <param name="m"></param>
		public void SetMargin(Margin m)
		{
			thumbOptions.Padding = m;
		} // SetMargin


		//--------------------------------------------------------------------------
		/// <summary>
		/// サムネール画像の背景色を取得します。
		/// </summary>
		/// <returns></returns>
		public Color GetBackColor()
		{
			return this.thumbOptions.Background;
		} // GetBackColor


		//--------------------------------------------------------------------------
		/// <summary>
        /// サムネール画像の背景色を設定します。
		/// </summary>
		/// <param name="c"></param>
		public void SetBackColor(Color c)
		{
			this.thumbOptions.Background = c;
		} // SetBackColor


		//--------------------------------------------------------------------------
		protected virtual int GetHitIndex(Element2 element)
		{
			// Default hit index when a derived class does not override it.
			return 0;
		} // GetHitIndex


		//--------------------------------------------------------------------------
		protected virtual PointF GetItemPoint(Element2 element, int index)
		{
			// The default point is (0, 0), so CreateHitRegion centres on the origin unless a
			// derived class overrides this.
			return new PointF();
		} // GetItemPoint


		//--------------------------------------------------------------------------
		/// <summary>
		/// 指定したインデックスの点を中心とする判定領域を取得します。
		/// </summary>
		/// <returns></returns>
		protected virtual Region CreateHitRegion(Element2 element, int index)
		{
			// The point comes from the virtual GetItemPoint, so derived classes decide where the
			// hit box sits.
			PointF pt = this.GetItemPoint(element, index);

			// Builds a 7 x 7 box: 3 units on each side of the point plus 1 for the point itself.
			// For example, a point at (10, 20) gives a box from (7, 17) to (14, 24).
			Region rgn = new Region(
				new RectangleF(pt.X - 3f, pt.Y - 3f, 3f * 2f + 1f, 3 * 2f + 1f)
			);

			// Region is IDisposable and a new one is built on each call, so the caller owns it and
			// should dispose it.
			return rgn;
		} // CreateHitRegion


		//--------------------------------------------------------------------------
		protected virtual void OnPointChanged(Element2 element, int index, PointF pt)
		{
		} // OnPointChanged


		//--------------------------------------------------------------------------
		public virtual void OnPaintItem(Element2 element, PaintEventArgs e)
		{
		} // OnPaintItem


		//--------------------------------------------------------------------------
		/// <summary>
		/// マウス押下時の位置を記録します
		/// </summary>
		/// <param name="e"></param>
		public virtual void OnMouseDown(MouseEventArgs e)
		{
			// Both points start at the press location, so any drag offset measured from dragPoint
			// begins at zero.
			this.pressPoint = e.Location;
			this.dragPoint = e.Location;
		} // OnMouseDown


		//--------------------------------------------------------------------------
		/// <summary>
		/// マウス離し時の位置を記録します
		/// </summary>
		/// <param name="e"></param>
		public virtual void OnMouseUp(MouseEventArgs e)
		{
			// Only pressPoint moves on release. dragPoint keeps the value it had.
			this.pressPoint = e.Location;
		} // OnMouseUp


		//--------------------------------------------------------------------------
		public virtual void OnMouseMove(MouseEventArgs e)
		{
		} // OnMouseMove



		//--------------------------------------------------------------------------
		/// <summary>
		/// 座標をページの範囲内に収めます
		/// </summary>
		/// <param name="pt"></param>
		protected Point ClampToPage(Point pt)
		{
			// Point is a struct, so only this local copy changes. Callers must use the returned
			// value.
			if (pt.X < 0) pt.X = 0;
			if (pt.Y < 0) pt.Y = 0;

			// The upper bounds are inclusive. For example, on a 200 x 250 host, (-5, 300) becomes
			// (0, 250).
			if (pt.X > this.host.Width) pt.X = this.host.Width;
			if (pt.Y > this.host.Height) pt.Y = this.host.Height;

			// The result always lies within 0 to host.Width and 0 to host.Height.
			return pt;
		} // ClampToPage


		//--------------------------------------------------------------------------
		public virtual void OnLoad(EventArgs e)
		{
		} // OnLoad


		//--------------------------------------------------------------------------
		public virtual void OnEnter(EventArgs e)
		{
		} // OnEnter


		//--------------------------------------------------------------------------
		public virtual void OnLeave(EventArgs e)
		{
		} // OnLeave

	} // class PageItemBase
