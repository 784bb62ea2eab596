/*
 * Double-buffered panel that paints a CaptureSurface into an offscreen bitmap and then copies the
 * bitmap to the screen. OnPaint clears the bitmap, then calls PaintBackground, the root's Paint
 * and PaintOverlay in that order, all on the bitmap's Graphics. When m_bEnableTextAntialias is
 * true (read and written through Get/SetRedrawNeeded), PaintBackground starts a PerformanceTimer
 * and PaintOverlay stops it, then passes the elapsed milliseconds to the rendered handlers. The
 * bitmap is kept from one paint to the next and is dropped on resize.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

internal class BufferedPanel : Panel
{
	protected CaptureSurface rootElement;
	private BufferedPanelRenderedCallback m_RenderSurfaceChanged;
	private Bitmap m_imgDouble;
	private bool m_bEnableTextAntialias = true;
	/// <summary>
	/// UserPaint with AllPaintingInWmPaint sends all drawing through OnPaint, and ResizeRedraw
	/// invalidates the whole control on resize, which works together with the bitmap reset in
	/// OnResize.
	/// </summary>
	public BufferedPanel()
	{
		this.SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.DoubleBuffer, true);
		this.UpdateStyles();
	}
	public CaptureSurface GetRoot()
	{
		return this.rootElement;
	}
	/// <summary>
	/// Each call adds one more subscription to the given surface, and nothing in this class removes
	/// one.
	/// </summary>
	public void SetRoot(CaptureSurface value)
	{
		this.rootElement = value;
		if (this.rootElement != null)
		{
			this.rootElement.AddRefreshed(new DokumentListeRefreshedCallback(this.OnRootChanged));
		}
	}
	public bool GetRedrawNeeded()
	{
		return this.m_bEnableTextAntialias;
	}
	public void SetRedrawNeeded(bool value)
	{
		this.m_bEnableTextAntialias = value;
	}
	public void AddRenderedHandler(BufferedPanelRenderedCallback value)
	{
		this.m_RenderSurfaceChanged = (BufferedPanelRenderedCallback)Delegate.Combine(this.m_RenderSurfaceChanged, value);
	}
	public void RemoveRenderedHandler(BufferedPanelRenderedCallback value)
	{
		this.m_RenderSurfaceChanged = (BufferedPanelRenderedCallback)Delegate.Remove(this.m_RenderSurfaceChanged, value);
	}
	public virtual void OnRootChanged(CaptureSurface dc)
	{
	}
	protected override void OnResize(EventArgs e)
	{
		// Disposing the bitmap here makes the next OnPaint allocate a new one that matches the new
		// ClientSize.
		if (this.m_imgDouble != null)
		{
			this.m_imgDouble.Dispose();
			this.m_imgDouble = null;
		}
		base.OnResize(e);
	}
	protected override void OnPaint(PaintEventArgs e)
	{
		if (base.DesignMode)
		{
			return;
		}
		// A zero width or height would make the Bitmap constructor throw, so painting is skipped
		// instead.
		if (base.ClientSize.Width <= 0 || base.ClientSize.Height <= 0)
		{
			return;
		}
		if (this.m_imgDouble == null)
		{
			this.m_imgDouble = new Bitmap(base.ClientSize.Width, base.ClientSize.Height);
		}
		Graphics graphics = Graphics.FromImage(this.m_imgDouble);
		PaintEventArgs paintEventArgs = new PaintEventArgs(graphics, e.ClipRectangle);
		graphics.Clear(this.BackColor);
		graphics.Transform.Reset();
		this.PaintBackground(paintEventArgs);
		if (this.rootElement != null)
		{
			this.rootElement.Paint(paintEventArgs);
		}
		this.PaintOverlay(paintEventArgs);
		graphics.Dispose();
		base.OnPaint(e);
		e.Graphics.DrawImage(this.m_imgDouble, 0, 0);
	}
	protected virtual void PaintBackground(PaintEventArgs e)
	{
		if (this.m_bEnableTextAntialias)
		{
			PerformanceTimer.Start(StringTable.ResolveString(-1508995045));
		}
	}
	protected virtual void PaintOverlay(PaintEventArgs e)
	{
		if (!this.m_bEnableTextAntialias)
		{
			return;
		}
		PerformanceTimer.Stop(StringTable.ResolveString(-1508995045));
		if (this.m_RenderSurfaceChanged != null)
		{
			this.m_RenderSurfaceChanged(PerformanceTimer.GetElapsedMilliseconds(StringTable.ResolveString(-1508995045)));
		}
	}
}
