/*
 * Holds four separate pieces: a vector shape that draws one straight segment from stored
 * coordinates, a length value parsed from text with a unit suffix and converted to pixels, a base
 * view for a canvas that keeps capture and thumbnail settings and tracks mouse points, and a lexer
 * that reads command letters and numbers from path-style text. The segment's coordinates are
 * filled from XML attributes through the attribute hooks. They are turned into a path when the
 * base type calls UpdatePath. The view forwards its accessors to two option objects it owns. The
 * lexer is driven by repeated Advance or ReadValue calls over one string.
 */
#pragma warning disable 436
using System;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Timers;
using System.Windows.Forms;
using System.Xml;
using Microsoft.Win32;
using Syteren.HtmlCaptureNet;
using Timer=System.Threading.Timer;

/// <summary>
/// UpdatePath rebuilds this shape's path from the four coordinates, so a setter that changes any
/// one of them raises the change notification.
/// </summary>
internal sealed class BoxBorder : PathShape2
{
	private Measure x1;
	private Measure y1;
	private Measure x2;
	private Measure y2;

	public BoxBorder()
	{
	}

	public override ShapeKind GetKind()
	{
		return ShapeKind.Line;
	}

	public Measure GetTop()
	{
		return x1;
	}

	/// <summary>
	/// Compares the values as floats and returns early when they are equal, so assigning the same
	/// value raises no change notification; the other three setters follow the same pattern.
	/// </summary>
	public void SetTop(Measure value)
	{
		if ((float)value == (float)this.x1)
		{
			return;
		}
		this.x1 = value;
		this.RaiseChanged();
	}

	public Measure GetRight()
	{
		return y1;
	}

	public void SetRight(Measure value)
	{
		if ((float)value == (float)this.y1)
		{
			return;
		}
		this.y1 = value;
		this.RaiseChanged();
	}

	public Measure GetBottom()
	{
		return x2;
	}

	public void SetBottom(Measure value)
	{
		if ((float)value == (float)this.x2)
		{
			return;
		}
		this.x2 = value;
		this.RaiseChanged();
	}

	public Measure GetLeft()
	{
		return y2;
	}

	public void SetLeft(Measure value)
	{
		if ((float)value == (float)this.y2)
		{
			return;
		}
		this.y2 = value;
		this.RaiseChanged();
	}

	/// <summary>
	/// Reset clears the previous geometry first; without it, each rebuild would append another
	/// segment. The segment runs from (x1, y1) to (x2, y2).
	/// </summary>
	protected override void UpdatePath()
	{
		Path.Reset();
		Path.AddLine((float)x1, (float)y1, (float)x2, (float)y2);
	}

	/// <summary>
	/// Passes each of the four attributes to LoadAttribute before the base handles the rest of the
	/// node.
	/// </summary>
	protected override void LoadChildren(XmlNode node)
	{
		LoadAttribute(node.Attributes["x1"]);
		LoadAttribute(node.Attributes["y1"]);
		LoadAttribute(node.Attributes["x2"]);
		LoadAttribute(node.Attributes["y2"]);
		base.LoadChildren(node);
	}

	/// <summary>
	/// Ids 80 to 83 map to x1, y1, x2 and y2 in that order; any other id goes to the base. A value
	/// that fails to parse sets the coordinate to 0 rather than keeping the old one.
	/// </summary>
	protected override void OnAttributeSet(int attribute, string value)
	{
		switch (attribute)
		{
			case 80:

			{
				if (!InputParser.TryParsePaintValue(value, ref x1))
				{
					x1 = (Measure)0f;
				}
				break;
			}

			case 81:

			{
				if (!InputParser.TryParsePaintValue(value, ref y1))
				{
					y1 = (Measure)0f;
				}
				break;
			}

			case 82:

			{
				if (!InputParser.TryParsePaintValue(value, ref x2))
				{
					x2 = (Measure)0f;
				}
				break;
			}

			case 83:

			{
				if (!InputParser.TryParsePaintValue(value, ref y2))
				{
					y2 = (Measure)0f;
				}
				break;
			}

			default:

			{
				base.OnAttributeSet(attribute, value);
				break;
			}
		}
	}
}

/// <summary>
/// Value is the number as written, scaled for percentages. Pixels is Value times the unit factor,
/// Unit records the suffix, and HasValue marks the length as set. Converting to float yields
/// Pixels.
/// </summary>
internal struct CssLength
{
	public bool HasValue;
	public Anchoring Unit;
	public float Value;
	public float Pixels;
	/// <summary>
	/// A bare float becomes a unitless length whose Value and Pixels are equal.
	/// </summary>
	public static implicit operator CssLength(float v)
	{
		CssLength d = default(CssLength);
		d.HasValue = true;
		d.Unit = Anchoring.Number;
		d.Pixels = d.Value = v;
		return d;
	}

	public static implicit operator float(CssLength v)
	{
		return v.Pixels;
	}

	/// <summary>
	/// Only trailing whitespace is trimmed, and suffixes are matched case-sensitively in the order
	/// shown. Returns false on null or on an unparseable number and leaves result unchanged; on
	/// success all four fields are written.
	/// </summary>
	public static bool TryParse(string text, ref CssLength result)
	{
		if (text == null)
		{
			return false;
		}
		Anchoring unit = Anchoring.Number;
		float value = 0f;
		float pixels = 0f;
		text = text.TrimEnd();
		// Pixel, em, ex, percent and unitless values keep factor 1, so their Pixels equal Value.
		// For example, "12pt" gives 12 * 1.25 = 15, "2in" gives 180 and "10mm" gives about 35.43.
		float factor = 1f;
		int length;
		if (text.EndsWith("px"))
		{
			unit = Anchoring.PixelSize;
			length = text.Length - 2;
		}
		else if (text.EndsWith("pt"))
		{
			unit = Anchoring.SizePt;
			length = text.Length - 2;
			factor = 1.25f;
		}
		else if (text.EndsWith("pc"))
		{
			unit = Anchoring.PCSize;
			length = text.Length - 2;
			factor = 15f;
		}
		else if (text.EndsWith("in"))
		{
			unit = Anchoring.InchesSize;
			length = text.Length - 2;
			factor = 90f;
		}
		else if (text.EndsWith("cm"))
		{
			unit = Anchoring.SizeCm;
			length = text.Length - 2;
			factor = 35.43307f;
		}
		else if (text.EndsWith("mm"))
		{
			unit = Anchoring.mm;
			length = text.Length - 2;
			factor = 3.543307f;
		}
		else if (text.EndsWith("em"))
		{
			unit = Anchoring.EmSize;
			length = text.Length - 2;
		}
		else if (text.EndsWith("ex"))
		{
			unit = Anchoring.ExSize;
			length = text.Length - 2;
		}
		else if (text.EndsWith("%"))
		{
			unit = Anchoring.Percentage;
			length = text.Length - 1;
		}
		else
		{
			unit = Anchoring.Number;
			length = text.Length;
		}
		try
		{
			value = float.Parse(text.Substring(0, length), System.Globalization.CultureInfo.InvariantCulture);
		}
		catch
		{
			return false;
		}
		// Percentages are stored as fractions: "50%" gives Value 0.5 and Pixels 0.5.
		if (unit == Anchoring.Percentage)
		{
			value = value * 0.01f;
		}
		pixels = value * factor;
		result.Pixels = pixels;
		result.Value = value;
		result.Unit = unit;
		result.HasValue = true;
		return true;
	}
}

/// <summary>
/// Base for canvas views, with mouse handling left abstract. One settings object and one thumbnail
/// options object are created per instance, and the accessors forward to them.
/// </summary>
internal abstract class CaptureViewBase
{
	protected int pageNumber = 0;
	protected DiagramCanvas host;
	private IBrowser browser;
	private Status status;
	private Bitmap primaryBitmap;
	private Bitmap secondaryBitmap;
	private CompleteEventHandler completed;
	public abstract void HandleMouseInput(MouseEventArgs e);
	protected Point MouseDownPoint = default(Point);
	protected Point MouseCurrentPoint = default(Point);
	private CaptureSettings settings = new CaptureSettings();
	private ThumbnailOptions thumbnail = new ThumbnailOptions();

	public CaptureViewBase(DiagramCanvas host)
	{
		this.host = host;
	}

	public TraceLevel GetTraceLevel()
	{
		return TraceLogger.GetLevel();
	}

	public void SetTraceLevel(TraceLevel level)
	{
		TraceLogger.SetLevel(level);
	}

	public void SetTraceFile(string value)
	{
		Licensing.SetEncryptedData(value);
	}

	/// <summary>
	/// Lock-free add: combines the handler into the current delegate and publishes the result only
	/// if no other thread replaced the field in between; otherwise it retries with the newer value.
	/// RemoveCompleted uses the same loop.
	/// </summary>
	public void AddCompleted(CompleteEventHandler handler)
	{
		CompleteEventHandler current = this.completed;
		CompleteEventHandler previous;
		do
		{
			previous = current;
			CompleteEventHandler combined = (CompleteEventHandler)Delegate.Combine(previous, handler);
			current = System.Threading.Interlocked.CompareExchange(ref this.completed, combined, previous);
		}
		while (current != previous);
	}

	public void RemoveCompleted(CompleteEventHandler handler)
	{
		CompleteEventHandler current = this.completed;
		CompleteEventHandler previous;
		do
		{
			previous = current;
			CompleteEventHandler remaining = (CompleteEventHandler)Delegate.Remove(previous, handler);
			current = System.Threading.Interlocked.CompareExchange(ref this.completed, remaining, previous);
		}
		while (current != previous);
	}

	/// <summary>
	/// The accessors from here to SetUseCache only forward to the settings object and hold no state
	/// of their own.
	/// </summary>
	public Size GetSize()
	{
		return settings.GetViewportSize();
	}

	public void SetSize(Size value)
	{
		settings.SetViewportSize(value);
	}

	public string GetTitle()
	{
		return settings.GetReferer();
	}

	public void SetTitle(string value)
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

	public string GetUrl()
	{
		return settings.GetHeaders();
	}

	public void SetUrl(string value)
	{
		settings.SetHeaders(value);
	}

	public CookieManager GetCookieManager()
	{
		return settings.GetCookies();
	}

	public string GetReferrer()
	{
		return settings.GetUserAgent();
	}

	public void SetReferrer(string value)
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

	public Credential GetCredential()
	{
		return settings.GetCredentials();
	}

	public void SetCredential(Credential value)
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

	public Size GetPageSize()
	{
		return settings.GetMaxSize();
	}

	public void SetPageSize(Size value)
	{
		settings.SetMaxSize(value);
	}

	public bool GetEnableScripts()
	{
		return settings.GetForceSnap();
	}

	public void SetEnableScripts(bool value)
	{
		settings.SetForceSnap(value);
	}

	public bool GetLoadImages()
	{
		return settings.GetActiveXEnabled();
	}

	public void SetLoadImages(bool value)
	{
		settings.SetActiveXEnabled(value);
	}

	public bool GetEnableCookies()
	{
		return settings.GetJavaEnabled();
	}

	public void SetEnableCookies(bool value)
	{
		settings.SetJavaEnabled(value);
	}

	public bool GetFollowRedirects()
	{
		return settings.GetImagesEnabled();
	}

	public void SetFollowRedirects(bool value)
	{
		settings.SetImagesEnabled(value);
	}

	public bool GetShowErrors()
	{
		return settings.GetScriptsEnabled();
	}

	public void SetShowErrors(bool value)
	{
		settings.SetScriptsEnabled(value);
	}

	public bool GetAllowPopups()
	{
		return settings.GetVideosEnabled();
	}

	public void SetAllowPopups(bool value)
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

	/// <summary>
	/// The thumbnail accessors below read and write fields of the thumbnail options object
	/// directly.
	/// </summary>
	public Size GetThumbnailSize()
	{
		return thumbnail.ThumbSize;
	}

	public void SetThumbnailSize(Size value)
	{
		thumbnail.ThumbSize = value;
	}

	public ThumbFitMode GetThumbFitMode()
	{
		return thumbnail.FitMode;
	}

	public void SetThumbFitMode(ThumbFitMode value)
	{
		thumbnail.FitMode = value;
	}

	public Rectangle GetThumbnailBounds()
	{
		return thumbnail.Crop;
	}

	public void SetThumbnailBounds(Rectangle value)
	{
		thumbnail.Crop = value;
	}

	public Margin GetMargin()
	{
		return thumbnail.Padding;
	}

	public void SetMargin(Margin value)
	{
		thumbnail.Padding = value;
	}

	public Color GetBackColor()
	{
		return thumbnail.Background;
	}

	public void SetBackColor(Color value)
	{
		thumbnail.Background = value;
	}

	/// <summary>
	/// The base has no handle points; subclasses override this together with GetItemPoint.
	/// </summary>
	protected virtual int GetItemCount(CanvasItem item)
	{
		return 0;
	}

	protected virtual PointF GetItemPoint(CanvasItem item, int index)
	{
		PointF point = default(PointF);
		return point;
	}

	/// <summary>
	/// The hit area is a 7x7 square around the point: a point at (10, 10) gives a rectangle from
	/// (7, 7) to (14, 14).
	/// </summary>
	protected virtual Region CreateHitRegion(CanvasItem item, int index)
	{
		PointF point = GetItemPoint(item, index);
		return new Region(new RectangleF(point.X - 3f, point.Y - 3f, 7f, 7f));
	}

	protected virtual void OnItemChanged(CanvasItem item, int index, PointF point)
	{
	}

	public virtual void OnPaint(CanvasItem item, PaintEventArgs e)
	{
	}

	/// <summary>
	/// Both points start at the press location; subclasses can update the current point as the
	/// mouse moves.
	/// </summary>
	public virtual void OnMouseDown(MouseEventArgs e)
	{
		MouseDownPoint = e.Location;
		MouseCurrentPoint = e.Location;
	}

	public virtual void OnMouseUp(MouseEventArgs e)
	{
		MouseDownPoint = e.Location;
	}

	public virtual void OnMouseMove(MouseEventArgs e)
	{
	}

	/// <summary>
	/// Clamps each axis to the range 0 through the host's width or height, inclusive. With a host
	/// 200 wide, an X of -5 becomes 0 and an X of 250 becomes 200.
	/// </summary>
	protected Point ClampPoint(Point point)
	{
		Point result = point;
		if (result.X < 0)
		{
			result.X = 0;
		}
		if (result.Y < 0)
		{
			result.Y = 0;
		}
		if (result.X > host.Width)
		{
			result.X = host.Width;
		}
		if (result.Y > host.Height)
		{
			result.Y = host.Height;
		}
		return result;
	}

	public virtual void OnActivated(EventArgs e)
	{
	}

	public virtual void OnDeactivated(EventArgs e)
	{
	}

	public virtual void OnClosed(EventArgs e)
	{
	}
}

/// <summary>
/// Tokenizer for path-style text. Characters are classed by three 256-bit sets built from strings,
/// and Advance moves past separators to the next command letter or number.
/// </summary>
internal sealed class NumberLexer
{
	private string text;
	private int position;
	private float value;
	private char command;
	/// <summary>
	/// Each set is 16 ushorts of 16 bits, one bit per character code from 0 to 255.
	/// </summary>
	private ushort[] separatorSet = new ushort[16];
	private ushort[] commandSet = new ushort[16];
	private ushort[] numberSet = new ushort[16];
	public NumberLexer(string text)
	{
		this.text = text;
		position = 0;
		command = '\x0000';
		value = 0f;
		BuildSet(commandSet, commandChars);
		BuildSet(numberSet, numberChars);
		BuildSet(separatorSet, separatorChars);
	}

	private static string commandChars = StringTable.ResolveString(-1508994473);

	private static string numberChars = StringTable.ResolveString(-1508994442);

	private static string separatorChars = StringTable.ResolveString(-1508994462);

	/// <summary>
	/// Clears the set, then sets the bit for each character: code c lands in word c &gt;&gt; 4 at
	/// bit c &amp; 15, so code 46 goes to word 2, bit 14. Only the low 8 bits of a code are used,
	/// so characters above 255 share bits with lower codes.
	/// </summary>
	private static void BuildSet(ushort[] set, string chars)
	{
		int index = 0;
		while (index < set.Length)
		{
			set[index] = 0;
			index++;
		}
		char current;
		uint code;
		string source = chars;
		int charIndex = 0;
		while (charIndex < source.Length)
		{
			current = source[charIndex];
			code = (uint)current & 255u;
			set[(int)code >> 4] |= (ushort)(1 << ((int)code & 15));
			charIndex++;
		}
	}

	private bool Contains(ushort[] set, uint code)
	{
		char bits;
		// Masking the word index with 15 keeps every code inside the 16-word array.
		bits = (char)set[((int)code >> 4) & 15];
		int one = 1;
		bool missing = (bits & one << ((int)code & 15)) == 0;
		return !missing;
	}

	private bool IsCommand(char c)
	{
		ushort[] set = commandSet;
		uint code = (uint)c;
		return Contains(set, code);
	}

	private bool IsNumberChar(char c)
	{
		ushort[] set = numberSet;
		uint code = (uint)c;
		return Contains(set, code);
	}

	private bool IsSeparator(char c)
	{
		ushort[] set = separatorSet;
		uint code = (uint)c;
		return Contains(set, code);
	}

	/// <summary>
	/// Returns false on null text, at the end of the text, or when a number fails to parse. Throws
	/// on any character that is not a separator, command or number character. A command character
	/// updates the stored command, and then the following number is read; a trailing command with
	/// nothing after it returns true and leaves the value unchanged.
	/// </summary>
	public bool Advance()
	{
		if (text == null)
		{
			return false;
		}
		while (position < text.Length && !IsCommand(text[position]) && !IsNumberChar(text[position]))
		{
			if (!IsSeparator(text[position]))
			{
				throw new ArgumentException(StringTable.ResolveString(-1508994360));
			}
			position++;
		}
		if (position == text.Length)
		{
			return false;
		}
		if (IsCommand(text[position]))
		{
			// A sign opens a number instead of becoming the command, so the previous command stays
			// in effect.
			if (text[position] == '-' || text[position] == '+')
			{
				return ReadNumber();
			}
			int start = position;
			position = start + 1;
			command = text[start];
			while (position < text.Length && IsSeparator(text[position]))
			{
				position++;
			}
			if (position == text.Length)
			{
				return true;
			}
		}
		return ReadNumber();
	}

	/// <summary>
	/// Reads one token and requires the current command to equal expected. Because the command
	/// persists across calls, a bare number after that command also passes.
	/// </summary>
	public float ReadValue(char expected)
	{
		if (!Advance())
		{
			throw new ArgumentException(StringTable.ResolveString(-1508994328));
		}
		char c = GetExponentChar();
		if (c != expected)
		{
			throw new ArgumentException(StringTable.ResolveString(-1508994417));
		}
		return GetValue();
	}

	public char GetExponentChar()
	{
		return command;
	}

	public float GetValue()
	{
		return value;
	}

	/// <summary>
	/// Reads an optional sign and then the longest run of number characters. A sign with no digits
	/// after it, or an empty run, fails to parse and returns false.
	/// </summary>
	private bool ReadNumber()
	{
		int start = position;
		string number;
		if (position < text.Length)
		{
			char sign = text[position];
			if (sign == '-' || sign == '+')
			{
				position++;
			}
		}
		while (position < text.Length && IsNumberChar(text[position]))
		{
			position++;
		}
		number = text.Substring(start, position - start);
		try
		{
			// The decimal separator is always the dot. On failure, value keeps the previous number
			// and false is returned.
			value = float.Parse(number, System.Globalization.CultureInfo.InvariantCulture);
		}
		catch
		{
			return false;
		}
		return true;
	}
}
