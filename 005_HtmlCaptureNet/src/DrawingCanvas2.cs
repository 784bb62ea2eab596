/// <summary>
/// Keeps a list of selected elements on a white canvas and routes mouse input and selection
/// painting to a handler chosen by the active tool. The handler table maps each tool kind to a
/// handler and starts with only the select handler. Every lookup uses the current activeTool, so
/// SetActiveTool changes which handler receives later mouse events and overlay painting. Selection
/// changes clear or extend the list, then ask the document to repaint either one item or all
/// layers.
/// </summary>
internal sealed class DrawingCanvas2 : ControlBase
{
  private NodeKind activeTool;
  private System.Collections.Generic.List<VisualElement> selection = new System.Collections.Generic.List<VisualElement>();
  /// <summary>
  /// Every mouse and paint method indexes this with activeTool. The Dictionary indexer throws
  /// KeyNotFoundException when the active tool has no entry, so a tool needs an entry here before
  /// it is made active.
  /// </summary>
  private System.Collections.Generic.Dictionary<NodeKind, CaptureElement2> toolHandlers = new System.Collections.Generic.Dictionary<NodeKind, CaptureElement2>();
  public DrawingCanvas2()
  {
    this.BackColor = System.Drawing.Color.White;
    this.toolHandlers.Add(NodeKind.Select, new ToolHandler(this));
  }

  /// <summary>
  /// Returns the live list, not a copy, so a caller that changes it changes the selection itself
  /// without any repaint.
  /// </summary>
  public System.Collections.Generic.List<VisualElement> GetSelection()
  {
    return this.selection;
  }

  public NodeKind GetActiveTool()
  {
    return this.activeTool;
  }

  public void SetActiveTool(NodeKind tool)
  {
    this.activeTool = tool;
    return;
  }

  public void SelectShape(VisualElement shape)
  {
    this.ApplySelection(shape, false);
    return;
  }

  /// <summary>
  /// With append false, the list is cleared first, so the shape becomes the only selection and all
  /// layers are repainted. With append true, the shape joins what is already selected and only that
  /// item is repainted. A null shape adds nothing, so ApplySelection(null, false) empties the
  /// selection.
  /// </summary>
  public void ApplySelection(VisualElement shape, bool append)
  {
    if (!append)
    {
      this.selection.Clear();
    }

    if (shape != null)
    {
      this.selection.Add(shape);
    }

    if (append)
    {
      this.GetDocument().InvalidateItem(shape);
    }
    else
    {
      this.GetDocument().InvalidateLayers();
    }
  }

  public void SelectInRectangle(System.Drawing.RectangleF region, bool append)
  {
    // -1 makes SelectInRegion walk every root layer instead of one index.
    int allLayers = -1;
    this.SelectInRegion(allLayers, region, append);
  }

  /// <summary>
  /// An element is picked only when its whole bounds lie inside region. With region (0,0,100,100),
  /// bounds (10,10,20,20) are taken, but (90,90,20,20) are not, since they reach 110. Any other
  /// layerIndex is used directly as an index into the document's roots.
  /// </summary>
  public void SelectInRegion(int layerIndex, System.Drawing.RectangleF region, bool append)
  {
    if (!append)
    {
      this.selection.Clear();
    }

    if (layerIndex == -1)
    {
      foreach (TextLayer layer in this.Document.GetRoots())
      {
        SequenceWalker walker = layer.GetChildren().GetWalker();
        try
        {
          while (walker.MoveNext())
          {
            VisualElement item = (VisualElement)walker.GetCurrent();
            if (region.Contains(item.GetBounds()))
            {
              this.selection.Add(item);
            }
          }
        }
        finally
        {
          // The walker is disposed only when it implements IDisposable, as a foreach would do.
          // This happens even when a cast or Contains call throws.
          System.IDisposable disposable = (object)walker as System.IDisposable;
          if (disposable != null)
          {
            disposable.Dispose();
          }
        }
      }
    }
    else
    {
      SequenceWalker layerWalker = this.Document.GetRoots()[layerIndex].GetChildren().GetWalker();
      try
      {
        while (layerWalker.MoveNext())
        {
          VisualElement layerItem = (VisualElement)layerWalker.GetCurrent();
          if (region.Contains(layerItem.GetBounds()))
          {
            this.selection.Add(layerItem);
          }
        }
      }
      finally
      {
        System.IDisposable layerDisposable = (object)layerWalker as System.IDisposable;
        if (layerDisposable != null)
        {
          layerDisposable.Dispose();
        }
      }
    }

    // Repaints every layer once after the walk, whatever was added.
    this.Document.InvalidateLayers();
    return;
  }

  /// <summary>
  /// Removing a shape that is not selected leaves the list unchanged but still repaints that shape
  /// when it is not null.
  /// </summary>
  public void DeselectShape(VisualElement shape)
  {
    this.selection.Remove(shape);
    if (shape != null)
    {
      this.GetDocument().InvalidateItem(shape);
    }

    return;
  }

  public bool IsSelected(VisualElement shape)
  {
    return this.selection.Contains(shape);
  }

  public override void ResetSelection(CaptureDocument document)
  {
    // Passing null clears the selection and repaints all layers before the base class handles the
    // new document.
    this.SelectShape(null);
    base.ResetSelection(document);
    return;
  }

  protected override void PaintShapes(System.Windows.Forms.PaintEventArgs e)
  {
    // The transform is reset so that selection overlays are painted in untransformed coordinates,
    // before the base class paints the shapes.
    e.Graphics.ResetTransform();
    foreach (VisualElement item in this.selection)
    {
      // The handler is looked up again for each selected item, and both the handler and the item
      // must be non-null for an overlay to be drawn.
      CaptureElement2 handler = this.toolHandlers[this.activeTool];
      if (handler != null && item != null)
      {
        handler.PaintOverlay(item, e);
      }
    }

    base.PaintShapes(e);
    return;
  }

  protected override void OnMouseDown(System.Windows.Forms.MouseEventArgs e)
  {
    // Mouse down, up, double-click and move each forward to a method of the active tool's handler.
    // None of these overrides calls its base method.
    CaptureElement2 handler = this.toolHandlers[this.activeTool];
    if (handler != null)
    {
      handler.TrackMouseDown(e);
    }

    return;
  }

  protected override void OnMouseUp(System.Windows.Forms.MouseEventArgs e)
  {
    CaptureElement2 handler = this.toolHandlers[this.activeTool];
    if (handler != null)
    {
      handler.TrackMouseMove(e);
    }

    return;
  }

  protected override void OnMouseDoubleClick(System.Windows.Forms.MouseEventArgs e)
  {
    CaptureElement2 handler = this.toolHandlers[this.activeTool];
    if (handler != null)
    {
      handler.HandleMouseLeave(e);
    }

    return;
  }

  protected override void OnMouseMove(System.Windows.Forms.MouseEventArgs e)
  {
    CaptureElement2 handler = this.toolHandlers[this.activeTool];
    if (handler != null)
    {
      handler.ProcessMouseInput(e);
    }

    return;
  }
}
