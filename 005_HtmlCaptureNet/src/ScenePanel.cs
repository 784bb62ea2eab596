/*
 * Paints a scene into an off-screen bitmap the size of the client area, then copies that bitmap
 * onto the panel in one call. The bitmap is kept between paints and dropped on resize, so the next
 * paint creates one at the new size. DrawGrid and DrawOverlay bracket the scene paint. When
 * showGrid is on, the first starts a named profile timer and the second stops it and passes the
 * elapsed milliseconds to any contentChanged handlers. SetScene subscribes the overridable
 * HandleSceneChanged to the scene's change notice.
 */
using Syteren.HtmlCaptureNet;

internal class ScenePanel : System.Windows.Forms.Panel
{
  protected SceneView scene;
  private ScenePanelContentChangedCallback contentChanged;
  private System.Drawing.Bitmap buffer;
  private bool showGrid = true;
  public ScenePanel()
  {
    // UserPaint and AllPaintingInWmPaint route all painting through OnPaint, and ResizeRedraw
    // repaints the whole panel after every size change.
    this.SetStyle(System.Windows.Forms.ControlStyles.UserPaint | System.Windows.Forms.ControlStyles.ResizeRedraw | System.Windows.Forms.ControlStyles.AllPaintingInWmPaint | System.Windows.Forms.ControlStyles.DoubleBuffer, true);
    this.UpdateStyles();
  }

  public SceneView GetScene()
  {
    return this.scene;
  }

  public void SetScene(SceneView value)
  {
    this.scene = value;
    if (this.scene != null)
    {
      this.scene.AddChanged(this.HandleSceneChanged);
    }

    return;
  }

  public bool GetShowGrid()
  {
    return this.showGrid;
  }

  public void SetShowGrid(bool value)
  {
    this.showGrid = value;
    return;
  }

  public void AddContentChanged(ScenePanelContentChangedCallback handler)
  {
    // Delegate.Combine builds a multicast list, so adding the same handler twice makes it run
    // twice per notice.
    this.contentChanged = (ScenePanelContentChangedCallback)System.Delegate.Combine(this.contentChanged, handler);
    return;
  }

  public void RemoveContentChanged(ScenePanelContentChangedCallback handler)
  {
    this.contentChanged = (ScenePanelContentChangedCallback)System.Delegate.Remove(this.contentChanged, handler);
    return;
  }

  public virtual void HandleSceneChanged(SceneView sender)
  {
  }

  protected override void OnResize(System.EventArgs e)
  {
    if (this.buffer != null)
    {
      this.buffer.Dispose();
      this.buffer = null;
    }

    base.OnResize(e);
    return;
  }

  protected override void OnPaint(System.Windows.Forms.PaintEventArgs e)
  {
    if (this.DesignMode)
    {
      return;
    }

    // A panel with a zero width or height would need a Bitmap with a 0 dimension, which cannot be
    // created, so painting stops here.
    if (this.ClientSize.Width <= 0 || this.ClientSize.Height <= 0)
    {
      return;
    }

    if (this.buffer == null)
    {
      this.buffer = new System.Drawing.Bitmap(this.ClientSize.Width, this.ClientSize.Height);
    }

    System.Drawing.Graphics bufferGraphics = System.Drawing.Graphics.FromImage(this.buffer);
    System.Windows.Forms.PaintEventArgs bufferArgs = new System.Windows.Forms.PaintEventArgs(bufferGraphics, e.ClipRectangle);
    bufferGraphics.Clear(this.BackColor);
    bufferGraphics.Transform.Reset();
    this.DrawGrid(bufferArgs);
    if (this.scene != null)
    {
      this.scene.Paint(bufferArgs);
    }

    this.DrawOverlay(bufferArgs);
    bufferGraphics.Dispose();
    // The buffer is drawn last at (0,0) and matches the client size, so it covers anything painted
    // by Paint event handlers during base.OnPaint.
    base.OnPaint(e);
    e.Graphics.DrawImage(this.buffer, 0, 0);
    return;
  }

  protected virtual void DrawGrid(System.Windows.Forms.PaintEventArgs e)
  {
    if (this.showGrid)
    {
      ProfileTimer.Start(StringTable.ResolveString(-1508995045));
    }

    return;
  }

  protected virtual void DrawOverlay(System.Windows.Forms.PaintEventArgs e)
  {
    if (this.showGrid)
    {
      ProfileTimer.Stop(StringTable.ResolveString(-1508995045));
      if (this.contentChanged != null)
      {
        this.contentChanged(ProfileTimer.GetLastElapsedMs(StringTable.ResolveString(-1508995045)));
      }
    }

    return;
  }
}
