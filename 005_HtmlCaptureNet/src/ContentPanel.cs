/*
 * A double-buffered panel that paints a Diagram into an offscreen bitmap and then draws that
 * bitmap onto the screen. OnPaint runs PaintBackdrop, the diagram's DrawContent and PaintOverlay,
 * in that order. When rendering is enabled, the backdrop starts a named timing and the overlay
 * stops it and reports the elapsed milliseconds to the notify handlers. Resizing discards the
 * bitmap, and the next paint rebuilds it at the new client size.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

internal class ContentPanel: Panel
{
	protected Diagram content;
	ContentPanelNotifyCallback notifyHandler;
	Bitmap doubleBuffer;
	bool renderEnabled = true;

	public ContentPanel () {
		SetStyle (ControlStyles.UserPaint, true);
		SetStyle (ControlStyles.DoubleBuffer, true);
		SetStyle (ControlStyles.ResizeRedraw, true);
		SetStyle (ControlStyles.AllPaintingInWmPaint, true);
		UpdateStyles ();
	}
	
	public Diagram GetContent ()
	{
		return content;
	}
	
	public void SetContent (Diagram content)
	{
		this.content = content;
		// Registers OnContentChanged, which does nothing here and exists for subclasses to
		// override.
		if (this.content != null)
			this.content.AddChanged (new DiagramChangedCallback (OnContentChanged));
	}
	
	public bool IsRenderEnabled ()
	{
		return renderEnabled;
	}
	
	public void SetRenderEnabled (bool value)
	{
		renderEnabled = value;
	}
	
	public void AddNotifyHandler (ContentPanelNotifyCallback handler)
	{
		notifyHandler += handler;
	}
	
	public void RemoveNotifyHandler (ContentPanelNotifyCallback handler)
	{
		notifyHandler -= handler;
	}
	
	public virtual void OnContentChanged (Diagram content)
	{
	}
	
	protected override void OnResize(EventArgs e)
	{
		if (doubleBuffer != null) {
			doubleBuffer.Dispose ();
			doubleBuffer = null;
		}
		base.OnResize (e);
	}
	
	protected override void OnPaint (PaintEventArgs e)
	{	
		if (DesignMode) return;

		// Created lazily, so the first paint after a resize gets a buffer of the current size.
		if (doubleBuffer == null)
			doubleBuffer = new Bitmap (ClientSize.Width, ClientSize.Height);

		Graphics graph = Graphics.FromImage (doubleBuffer);
		
		PaintEventArgs pe = new PaintEventArgs (graph, e.ClipRectangle);
		
		graph.Clear (BackColor);
		graph.Transform.Reset ();
		PaintBackdrop (pe);
		if (content != null) content.DrawContent (pe);
		PaintOverlay (pe);
		graph.Dispose ();
		
		base.OnPaint (e);
		
		e.Graphics.DrawImage (doubleBuffer, 0, 0);
	}
	
	protected virtual void PaintBackdrop (PaintEventArgs e)
	{
		// This Start must pair with the Stop in PaintOverlay. An override that skips either base
		// call leaves the timing unmatched.
		if (renderEnabled)
			TimingStats.Start (StringTable.ResolveString (-1508995045));
	}
	
	protected virtual void PaintOverlay (PaintEventArgs e)
	{
		if (renderEnabled) {				
			TimingStats.Stop (StringTable.ResolveString (-1508995045));
			if (notifyHandler != null)
				notifyHandler (TimingStats.GetLastMilliseconds (StringTable.ResolveString (-1508995045)));
		}
	}
	
}
