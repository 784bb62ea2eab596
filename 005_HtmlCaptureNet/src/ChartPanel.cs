/*
 * Uses the same double-buffered painting scheme as BufferedPanel, but draws a Document3 root,
 * subscribes OnChartRootChanged to its validated callback, and times the paint with
 * PerformanceTimer2, whose LastElapsedMilliseconds value goes to the rendered handlers. OnPaint
 * renders the background hook, the root and the overlay hook into a cached bitmap sized to
 * ClientSize, then draws that bitmap at the origin.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

internal class ChartPanel : Panel
{
	protected Document3 root;
	private ChartPanelRenderedCallback m_RenderSurfaceChanged;
	private Bitmap m_imgDouble;
	private bool m_bEnableTextAntialias = true;
	public ChartPanel()
	{
		this.SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.DoubleBuffer, true);
		this.UpdateStyles();
	}
	public Document3 GetChartRoot()
	{
		return this.root;
	}
	public void SetChartRoot(Document3 value)
	{
		this.root = value;
		if (this.root != null)
		{
			// This runs on every SetChartRoot call with a non-null value, so each call adds one
			// subscription.
			this.root.AddValidated(new Document3ValidatedCallback(this.OnChartRootChanged));
		}
	}
	public bool GetChartRedrawNeeded()
	{
		return this.m_bEnableTextAntialias;
	}
	public void SetChartRedrawNeeded(bool value)
	{
		this.m_bEnableTextAntialias = value;
	}
	public void AddChartRenderedHandler(ChartPanelRenderedCallback value)
	{
		this.m_RenderSurfaceChanged = (ChartPanelRenderedCallback)Delegate.Combine(this.m_RenderSurfaceChanged, value);
	}
	public void RemoveChartRenderedHandler(ChartPanelRenderedCallback value)
	{
		this.m_RenderSurfaceChanged = (ChartPanelRenderedCallback)Delegate.Remove(this.m_RenderSurfaceChanged, value);
	}
	public virtual void OnChartRootChanged(Document3 dc)
	{
	}
	protected override void OnResize(EventArgs e)
	{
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
		// No size check comes before this, so a client area with zero width or height makes the
		// Bitmap constructor throw ArgumentException.
		if (this.m_imgDouble == null)
		{
			this.m_imgDouble = new Bitmap(base.ClientSize.Width, base.ClientSize.Height);
		}
		Graphics graphics = Graphics.FromImage(this.m_imgDouble);
		PaintEventArgs paintEventArgs = new PaintEventArgs(graphics, e.ClipRectangle);
		graphics.Clear(this.BackColor);
		graphics.Transform.Reset();
		this.PaintChartBackground(paintEventArgs);
		if (this.root != null)
		{
			this.root.Paint(paintEventArgs);
		}
		this.PaintChartOverlay(paintEventArgs);
		graphics.Dispose();
		base.OnPaint(e);
		// This is drawn after base.OnPaint, so the bitmap covers anything that Paint event
		// handlers drew on e.Graphics.
		e.Graphics.DrawImage(this.m_imgDouble, 0, 0);
	}
	protected virtual void PaintChartBackground(PaintEventArgs e)
	{
		// The Start here and the Stop in PaintChartOverlay use the same key, so the measured span
		// covers the root's Paint call between them.
		if (this.m_bEnableTextAntialias)
		{
			PerformanceTimer2.Start(StringTable.ResolveString(-1508995045));
		}
	}
	protected virtual void PaintChartOverlay(PaintEventArgs e)
	{
		if (!this.m_bEnableTextAntialias)
		{
			return;
		}
		PerformanceTimer2.Stop(StringTable.ResolveString(-1508995045));
		if (this.m_RenderSurfaceChanged != null)
		{
			this.m_RenderSurfaceChanged(PerformanceTimer2.LastElapsedMilliseconds(StringTable.ResolveString(-1508995045)));
		}
	}
}
