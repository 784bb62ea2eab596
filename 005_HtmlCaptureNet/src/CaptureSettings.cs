using System;
using System.Drawing;
using Syteren.HtmlCaptureNet;

/// <summary>
/// Holds the capture options with their defaults. Each setter checks its range, then logs the new
/// value and only then stores it, so a value that fails its check is never logged or kept.
/// </summary>
internal sealed class CaptureSettings
{
	private Size mWindowSize = new Size(800, 600);
	private string mReferer;
	/// <summary>
	/// Starts as an empty array, not null, so a body is always present even when none was set.
	/// </summary>
	private byte[] mPostData = new byte[]{};
	private string mHeaders;
	private CookieManager mCookies = new CookieManager();
	private string mUserAgent;
	private Proxy mProxy = new Proxy();
	private Credential mCredential;
	private string mReadyScript;
	private int mPageLoadWaiting = 1000;
	private int mPageLoadTimeout = 60000;
	private float mScrollScale = 1;
	/// <summary>
	/// Size.Empty is 0 by 0. SetMaxSize accepts zero in either dimension, so this default passes
	/// the same check a caller's value must pass.
	/// </summary>
	private Size mMaxSize = Size.Empty;
	private bool mForceSnap;
	private bool mActiveXEnabled = true;
	private bool mJavaEnabled = true;
	private bool mImagesEnabled = true;
	private bool mScriptsEnabled = true;
	private bool mVideosEnabled = true;
	private bool mCacheEnabled = true;

	public CaptureSettings()
	{
	}

	/// <summary>
	/// ウィンドウサイズ（キャプチャサイズ）を取得します。
	/// </summary>
	/// <returns>ウィンドウサイズ</returns>
	public Size GetViewportSize()
	{
		return mWindowSize;
	}

	/// <summary>
	/// ウィンドウサイズ（キャプチャサイズ）を設定します。
	/// </summary>
	/// <param name="windowSize">ウィンドウサイズ</param>
	public void SetViewportSize(Size windowSize)
	{
		// Width and height must each be between 1 and 10000, ends included. A size of 0 or 10001
		// in either dimension throws before anything is logged.
		if(windowSize.Width <= 0 || windowSize.Width > 10000)
		{
			throw new ArgumentOutOfRangeException(StringTable.ResolveString(-1508993228), StringTable.ResolveString(-1508986198));
		}
		if(windowSize.Height <= 0 || windowSize.Height > 10000)
		{
			throw new ArgumentOutOfRangeException(StringTable.ResolveString(-1508993224), StringTable.ResolveString(-1508986198));
		}
		TraceLogger.LogInfo(StringTable.ResolveString(-1508986292), new object[] { windowSize.Width, windowSize.Height });
		mWindowSize = windowSize;
	}

	/// <summary>
	/// リンク元URLを取得します。
	/// </summary>
	/// <returns>リンク元URL</returns>
	public string GetReferer()
	{
		return mReferer;
	}

	/// <summary>
	/// リンク元URLを設定します。
	/// </summary>
	/// <param name="referer">リンク元URL</param>
	public void SetReferer(string referer)
	{
		TraceLogger.LogInfo(StringTable.ResolveString(-1508986263), new object[] { referer });
		mReferer = referer;
	}

	/// <summary>
	/// ページ取得時に送信するデータを取得します。
	/// </summary>
	/// <returns>送信するデータ</returns>
	public byte[] GetBody()
	{
		// Returns the stored array itself. Writing into it changes this object's body without
		// going through SetBody and without a log entry.
		return mPostData;
	}

	/// <summary>
	/// ページ取得時に送信するデータを設定します。
	/// </summary>
	/// <param name="postData">送信するデータ</param>
	public void SetBody(byte[] postData)
	{
		// The body is logged as ASCII text, so bytes above 127 appear altered in the log. The
		// bytes that are stored are unchanged.
		TraceLogger.LogInfo(StringTable.ResolveString(-1508986355), new object[] { System.Text.Encoding.ASCII.GetString(postData) });
		mPostData = postData;
	}

	/// <summary>
	/// リクエストに追加するヘッダーを取得します。
	/// </summary>
	/// <returns>リクエストに追加するヘッダー</returns>
	public string GetHeaders()
	{
		return mHeaders;
	}

	/// <summary>
	/// リクエストに追加するヘッダーを設定します。
	/// </summary>
	/// <param name="headers">リクエストに追加するヘッダー</param>
	public void SetHeaders(string headers)
	{
		// Adds the suffix only when it is missing, so passing headers that already end with it
		// does not double it. Null or empty headers are left as they are.
		if(!String.IsNullOrEmpty(headers) && !headers.EndsWith(StringTable.ResolveString(-1508986333)))
		{
			headers += StringTable.ResolveString(-1508986333);
		}
		// Only the logged text has the suffix replaced. The stored headers keep it.
		TraceLogger.LogInfo(StringTable.ResolveString(-1508986326), new object[] { headers == null ? null : headers.Replace(StringTable.ResolveString(-1508986333), StringTable.ResolveString(-1508985906)) });
		mHeaders = headers;
	}

	/// <summary>
	/// クッキー周りの設定を取得します。
	/// </summary>
	/// <returns>クッキー周りの設定</returns>
	public CookieManager GetCookies()
	{
		return mCookies;
	}

	/// <summary>
	/// クッキー周りの設定を設定します。
	/// </summary>
	/// <param name="cookies">クッキー周りの設定</param>
	public void SetCookies(CookieManager cookies)
	{
		// This is the only setter that writes nothing to the log.
		mCookies = cookies;
	}

	/// <summary>
	/// ユーザーエージェントを取得します。
	/// </summary>
	/// <returns>ユーザーエージェント</returns>
	public string GetUserAgent()
	{
		return mUserAgent;
	}

	/// <summary>
	/// ユーザーエージェントを設定します。
	/// </summary>
	/// <param name="userAgent">ユーザーエージェント</param>
	public void SetUserAgent(string userAgent)
	{
		TraceLogger.LogInfo(StringTable.ResolveString(-1508985869), new object[] { userAgent });
		mUserAgent = userAgent;
	}

	/// <summary>
	/// プロキシ設定を取得します。
	/// </summary>
	/// <returns>プロキシ設定</returns>
	public Proxy GetProxy()
	{
		return mProxy;
	}

	/// <summary>
	/// プロキシ設定を設定します。
	/// </summary>
	/// <param name="proxy">プロキシ設定</param>
	public void SetProxy(Proxy proxy)
	{
		// An empty proxy is logged with a fixed message instead of its host and port.
		string message;
		if(!proxy.IsEmpty)
		{
			message = String.Format(StringTable.ResolveString(-1508985968), proxy.HostName, proxy.Port);
		}
		else
		{
			message = StringTable.ResolveString(-1508985922);
		}
		TraceLogger.LogInfo(message, new object[0]);
		mProxy = proxy;
	}

	/// <summary>
	/// 認証情報を取得します。
	/// </summary>
	/// <returns>認証情報</returns>
	public Credential GetCredentials()
	{
		return mCredential;
	}

	/// <summary>
	/// 認証情報を設定します。
	/// </summary>
	/// <param name="credential">認証情報</param>
	public void SetCredentials(Credential credential)
	{
		// Logs only whether a credential is present, never its contents.
		TraceLogger.LogInfo(credential.IsEmpty ? StringTable.ResolveString(-1508986047) : StringTable.ResolveString(-1508985941), new object[0]);
		mCredential = credential;
	}

	/// <summary>
	/// 読み込み完了後に実行するスクリプトを取得します。
	/// </summary>
	/// <returns>読み込み完了後に実行するスクリプト</returns>
	public string GetReadyScript()
	{
		return mReadyScript;
	}

	/// <summary>
	/// 読み込み完了後に実行するスクリプトを設定します。
	/// </summary>
	/// <param name="readyScript">読み込み完了後に実行するスクリプト</param>
	public void SetReadyScript(string readyScript)
	{
		TraceLogger.LogInfo(StringTable.ResolveString(-1508985991), new object[] { readyScript });
		mReadyScript = readyScript;
	}

	/// <summary>
	/// ページ取得直後の待ち時間を取得します。
	/// </summary>
	/// <returns>ページ取得後の待ち時間</returns>
	public int GetDelayMilliseconds()
	{
		return mPageLoadWaiting;
	}

	/// <summary>
	/// ページ取得直後の待ち時間を設定します。
	/// </summary>
	/// <param name="pageLoadWaiting">ページ取得直後の待ち時間</param>
	public void SetDelayMilliseconds(int pageLoadWaiting)
	{
		// Accepts 0 to 1000000 milliseconds, ends included. Zero means there is no wait after the
		// page is fetched.
		if(pageLoadWaiting < 0 || pageLoadWaiting > 1000000)
		{
			throw new ArgumentOutOfRangeException(StringTable.ResolveString(-1508986536), StringTable.ResolveString(-1508986086));
		}
		TraceLogger.LogInfo(StringTable.ResolveString(-1508986056), new object[] { pageLoadWaiting });
		mPageLoadWaiting = pageLoadWaiting;
	}

	/// <summary>
	/// ページ読み込みタイムアウトを取得します。
	/// </summary>
	/// <returns>読み込みタイムアウト時間</returns>
	public int GetTimeoutMilliseconds()
	{
		return mPageLoadTimeout;
	}

	/// <summary>
	/// ページ読み込みタイムアウトを設定します。
	/// </summary>
	/// <param name="pageLoadTimeout">読み込みタイムアウト時間</param>
	public void SetTimeoutMilliseconds(int pageLoadTimeout)
	{
		// Only negative values are rejected. Zero passes, and there is no upper bound.
		if(pageLoadTimeout < 0)
		{
			throw new ArgumentException(StringTable.ResolveString(-1508987687));
		}
		TraceLogger.LogInfo(StringTable.ResolveString(-1508987674), new object[] { pageLoadTimeout });
		mPageLoadTimeout = pageLoadTimeout;
	}

	/// <summary>
	/// 表示倍率を取得します。
	/// </summary>
	/// <returns>表示倍率</returns>
	public float GetZoomFactor()
	{
		return mScrollScale;
	}

	/// <summary>
	/// 表示倍率を設定します。
	/// </summary>
	/// <param name="scrollScale">表示倍率</param>
	public void SetZoomFactor(float scrollScale)
	{
		// Accepts factors from 0.01 to 100, ends included. For example, 0.005 throws and 1.5 is
		// stored.
		if(scrollScale < 0.01f || scrollScale > 100)
		{
			throw new ArgumentException(StringTable.ResolveString(-1508987771));
		}
		TraceLogger.LogInfo(StringTable.ResolveString(-1508987823), new object[] { scrollScale });
		mScrollScale = scrollScale;
	}

	/// <summary>
	/// 最大サイズを取得します。
	/// </summary>
	/// <returns>最大サイズ</returns>
	public Size GetMaxSize()
	{
		return mMaxSize;
	}

	/// <summary>
	/// 最大サイズを設定します。
	/// </summary>
	/// <param name="maxSize">最大サイズ</param>
	public void SetMaxSize(Size maxSize)
	{
		// Each dimension must be zero or more. Zero in a dimension is allowed, as the default
		// shows.
		if(maxSize.Width < 0 || maxSize.Height < 0)
		{
			throw new ArgumentException(StringTable.ResolveString(-1508987791));
		}
		TraceLogger.LogInfo(StringTable.ResolveString(-1508987873), new object[] { maxSize.Width, maxSize.Height });
		mMaxSize = maxSize;
	}

	/// <summary>
	/// 失敗しても撮影するか取得します。
	/// </summary>
	/// <returns>失敗しても撮影するか</returns>
	public bool GetForceSnap()
	{
		return mForceSnap;
	}

	/// <summary>
	/// 失敗しても撮影するか設定します。
	/// </summary>
	/// <param name="forceSnap">失敗しても撮影するか</param>
	public void SetForceSnap(bool forceSnap)
	{
		TraceLogger.LogInfo(StringTable.ResolveString(-1508987868), new object[] { forceSnap });
		mForceSnap = forceSnap;
	}

	/// <summary>
	/// ActiveXを実行するか取得します。
	/// </summary>
	/// <returns>ActiveXを実行するか</returns>
	public bool GetActiveXEnabled()
	{
		return mActiveXEnabled;
	}

	/// <summary>
	/// ActiveXを実行するか設定します。
	/// </summary>
	/// <param name="activeXEnabled">ActiveXを実行するか</param>
	public void SetActiveXEnabled(bool activeXEnabled)
	{
		TraceLogger.LogInfo(StringTable.ResolveString(-1508987451), new object[] { activeXEnabled });
		mActiveXEnabled = activeXEnabled;
	}

	/// <summary>
	/// Javaを実行するか取得します。
	/// </summary>
	/// <returns>Javaを実行するか</returns>
	public bool GetJavaEnabled()
	{
		return mJavaEnabled;
	}

	/// <summary>
	/// Javaを実行するか設定します。
	/// </summary>
	/// <param name="javaEnabled">Javaを実行するか</param>
	public void SetJavaEnabled(bool javaEnabled)
	{
		TraceLogger.LogInfo(StringTable.ResolveString(-1508987423), new object[] { javaEnabled });
		mJavaEnabled = javaEnabled;
	}

	/// <summary>
	/// 画像を読み込むか取得します。
	/// </summary>
	/// <returns>画像を読み込むか</returns>
	public bool GetImagesEnabled()
	{
		return mImagesEnabled;
	}

	/// <summary>
	/// 画像を読み込むか設定します。
	/// </summary>
	/// <param name="imagesEnabled">画像を読み込むか</param>
	public void SetImagesEnabled(bool imagesEnabled)
	{
		TraceLogger.LogInfo(StringTable.ResolveString(-1508987520), new object[] { imagesEnabled });
		mImagesEnabled = imagesEnabled;
	}

	/// <summary>
	/// スクリプトを実行するか取得します。
	/// </summary>
	/// <returns>スクリプトを実行するか</returns>
	public bool GetScriptsEnabled()
	{
		return mScriptsEnabled;
	}

	/// <summary>
	/// スクリプトを実行するか設定します。
	/// </summary>
	/// <param name="scriptsEnabled">スクリプトを実行するか</param>
	public void SetScriptsEnabled(bool scriptsEnabled)
	{
		TraceLogger.LogInfo(StringTable.ResolveString(-1508987486), new object[] { scriptsEnabled });
		mScriptsEnabled = scriptsEnabled;
	}

	/// <summary>
	/// 動画を再生するか取得します。
	/// </summary>
	/// <returns>動画を再生するか</returns>
	public bool GetVideosEnabled()
	{
		return mVideosEnabled;
	}

	/// <summary>
	/// 動画を再生するか設定します。
	/// </summary>
	/// <param name="videosEnabled">動画を再生するか</param>
	public void SetVideosEnabled(bool videosEnabled)
	{
		TraceLogger.LogInfo(StringTable.ResolveString(-1508987569), new object[] { videosEnabled });
		mVideosEnabled = videosEnabled;
	}

	/// <summary>
	/// キャッシュを利用するか取得します。
	/// </summary>
	/// <returns>キャッシュを利用するか</returns>
	public bool GetCacheEnabled()
	{
		return mCacheEnabled;
	}

	/// <summary>
	/// キャッシュを利用するか設定します。
	/// </summary>
	/// <param name="cacheEnabled">キャッシュを利用するか</param>
	public void SetCacheEnabled(bool cacheEnabled)
	{
		TraceLogger.LogInfo(StringTable.ResolveString(-1508987543), new object[] { cacheEnabled });
		mCacheEnabled = cacheEnabled;
	}
}
