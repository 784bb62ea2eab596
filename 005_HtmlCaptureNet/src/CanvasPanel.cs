using System;
using System.Windows.Forms;
using System.Drawing;

/// <summary>
/// Double-buffered panel that paints the attached content.
/// </summary>
internal class CanvasPanel : Panel
{
	/// <summary>
	/// Attached content.
	/// </summary>
	protected PageCache content;
	
	private CanvasPanelPaintCallback paintHandlers;
	
	private Bitmap bitmapBuffer;
	
	private bool active = true;
	
	/// <summary>
	/// Constructor.
	/// </summary>
	public CanvasPanel ()
	{
		// UserPaint with AllPaintingInWmPaint routes all drawing through OnPaint, and ResizeRedraw
		// repaints the whole client area after every resize.
		SetStyle (ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer, true);
		UpdateStyles ();
	}
	
	/// <summary>
	/// Get the attached content.
	/// </summary>
	public PageCache GetContent ()
	{
		return content;
	}
	
	/// <summary>
	/// Attach new content.
	/// </summary>
	public void SetContent (PageCache newContent)
	{
		content = newContent;
		if (content != null) {
			// The handler is added to the new content only; content attached before is never
			// detached and keeps calling ProcessContent.
			content.AddChangedHandler (new PageCacheChangedCallback (ProcessContent));
		}
	}
	
	/// <summary>
	/// Is paint timing active?
	/// </summary>
	public bool GetActive ()
	{
		return active;
	}
	
	/// <summary>
	/// Enable or disable paint timing.
	/// </summary>
	public void SetActive (bool value)
	{
		active = value;
	}
	
	/// <summary>
	/// Add a handler that receives the paint time.
	/// </summary>
	public void AddHandler (CanvasPanelPaintCallback handler)
	{
		paintHandlers = (CanvasPanelPaintCallback)Delegate.Combine (paintHandlers, handler);
	}
	
	/// <summary>
	/// Remove a handler that receives the paint time.
	/// </summary>
	public void RemoveHandler (CanvasPanelPaintCallback handler)
	{
		paintHandlers = (CanvasPanelPaintCallback)Delegate.Remove (paintHandlers, handler);
	}
	
	/// <summary>
	/// Called when the attached content changes.
	/// </summary>
	/// <param name='arg'>
	/// The content.
	/// </param>
	public virtual void ProcessContent (PageCache arg)
	{
	}
	
	/// <summary>
	/// Override window resize.
	/// </summary>
	/// <param name='e'>
	/// E.
	/// </param>
	protected override void OnResize (EventArgs e)
	{
		// The buffer matches the old client size, so it is dropped here and rebuilt at the new
		// size on the next paint.
		if (bitmapBuffer != null) {
			bitmapBuffer.Dispose ();
			bitmapBuffer = null;
		}
		base.OnResize (e);
	}
	
	/// <summary>
	/// Override painting.
	/// </summary>
	/// <param name='e'>
	/// E.
	/// </param>
	protected override void OnPaint (PaintEventArgs e)
	{
		if (DesignMode) {
			return;
		}
		
		// Create bitmap buffer.
		if (bitmapBuffer == null) {
			// The buffer is created lazily and reused across paints until the next resize.
			bitmapBuffer = new Bitmap (ClientSize.Width, ClientSize.Height);
		}
		
		// Render to bitmap buffer.
		Graphics g = Graphics.FromImage (bitmapBuffer);
		// Painting goes to the bitmap's Graphics, while the window's clip rectangle is kept.
		PaintEventArgs epa = new PaintEventArgs (g, e.ClipRectangle);
		
		// Clear buffer.
		g.Clear (BackColor);
		
		// Graphics.Transform returns a copy, so this Reset has no effect on the Graphics itself.
		g.Transform.Reset ();
		DrawBackground (epa);
		
		// Paint content.
		if (content != null) {
			content.Paint (epa);
		}
		
		// Report the paint time.
		RaisePaintHandlers (epa);
		g.Dispose ();
		
		// Copy from buffer to window.
		base.OnPaint (e);
		// The buffer is copied at the origin in one call, so the window never shows a half-drawn
		// frame.
		e.Graphics.DrawImage (bitmapBuffer, 0, 0);
	}
	
	/// <summary>
	/// Called before the content is painted; starts the paint timer.
	/// </summary>
	/// <param name='e'>
	/// E.
	/// </param>
	protected virtual void DrawBackground (PaintEventArgs e)
	{
		if (active) {
			// The same timer key is used here and when the timer stops, so start and stop pair up.
			PerformanceTimer3.StartTimer (StringTable.ResolveString (-1508995045));
		}
	}
	
	/// <summary>
	/// Called after the content is painted; stops the paint timer and passes the time to the handlers.
	/// </summary>
	/// <param name='e'>
	/// E.
	/// </param>
	protected virtual void RaisePaintHandlers (PaintEventArgs e)
	{
		if (active) {
			PerformanceTimer3.StopTimer (StringTable.ResolveString (-1508995045));
			if (paintHandlers != null) {
				// The value is passed only when timing is active and at least one handler is
				// registered.
				paintHandlers (PerformanceTimer3.GetLastMilliseconds (StringTable.ResolveString (-1508995045)));
			}
		}
	}
}
