/// <summary>
/// Holds the attributes of a surface element in two parallel classes, Surface2 and Surface, along
/// with a selection tool, a child-collection wrapper and a parser for alignment keywords. Each
/// surface class reads its eight attributes from an XML node by handing each attribute to
/// LoadAttribute; the id-based apply method then parses the text into a typed field or falls back
/// to a default. Setters raise the change callback only when the new value differs. The selection
/// tool turns mouse events into handle resizing, moving the selected shapes or a rubber-band
/// selection. The dragMode set on mouse-down drives what mouse-move and mouse-up do.
/// </summary>
internal class Surface2 : ElementBase2 {
	private ShapeAlternate fillBrush;
	private VersionNumber2 labelName;
	private VersionNumber2 titleName;
	private ViewBox bounds;
	private BorderSpec anchor;
	private LengthValue2 lineWidth;
	private LengthValue2 dashLength;
	private LengthValue2 opacity;
	private LengthValue2 cornerRadius;
	/// <summary>
	/// The two name fields start from parsed default strings, so they hold a value even if the node
	/// lacks those attributes; the apply method falls back to the same strings.
	/// </summary>
	public Surface2()
	{
		TextParsers.TryParseValueSpec(StringTable.ResolveString(-1508993202), ref this.labelName);
		TextParsers.TryParseValueSpec(StringTable.ResolveString(-1508993168), ref this.titleName);
	}
	public ShapeAlternate GetFillBrush()
	{
		return this.fillBrush;
	}
	/// <summary>
	/// Each setter calls OnValueChanged only when the value really differs, so assigning the
	/// current value again does not trigger a change notification.
	/// </summary>
	public void SetFillBrush(ShapeAlternate value)
	{
		if (value != this.fillBrush)
		{
			this.fillBrush = value;
			this.OnValueChanged();
		}
	}
	public VersionNumber2 GetLabelName()
	{
		return this.labelName;
	}
	public void SetLabelName(VersionNumber2 value)
	{
		if (value != this.labelName)
		{
			this.labelName = value;
			this.OnValueChanged();
		}
	}
	public VersionNumber2 GetTitleName()
	{
		return this.titleName;
	}
	public void SetTitleName(VersionNumber2 value)
	{
		if (value != this.titleName)
		{
			this.titleName = value;
			this.OnValueChanged();
		}
	}
	public ViewBox GetBounds()
	{
		return this.bounds;
	}
	/// <summary>
	/// Struct-valued fields are compared through their own method rather than !=, and length values
	/// below through their float conversion.
	/// </summary>
	public void SetBounds(ViewBox value)
	{
		if (!value.exk(this.bounds))
		{
			this.bounds = value;
			this.OnValueChanged();
		}
	}
	public BorderSpec GetAnchor()
	{
		return this.anchor;
	}
	public void SetAnchor(BorderSpec value)
	{
		if (!value.dkn(this.anchor))
		{
			this.anchor = value;
			this.OnValueChanged();
		}
	}
	public LengthValue2 GetLineWidth()
	{
		return this.lineWidth;
	}
	public void SetLineWidth(LengthValue2 value)
	{
		// The comparison is on the float conversion, so two lengths whose float values are equal
		// count as unchanged.
		if ((float)value != (float)this.lineWidth)
		{
			this.lineWidth = value;
			this.OnValueChanged();
		}
	}
	public LengthValue2 GetDashLength()
	{
		return this.dashLength;
	}
	public void SetDashLength(LengthValue2 value)
	{
		if ((float)value != (float)this.dashLength)
		{
			this.dashLength = value;
			this.OnValueChanged();
		}
	}
	public LengthValue2 GetOpacity()
	{
		return this.opacity;
	}
	public void SetOpacity(LengthValue2 value)
	{
		if ((float)value != (float)this.opacity)
		{
			this.opacity = value;
			this.OnValueChanged();
		}
	}
	public LengthValue2 GetCornerRadius()
	{
		return this.cornerRadius;
	}
	public void SetCornerRadius(LengthValue2 value)
	{
		if ((float)value != (float)this.cornerRadius)
		{
			this.cornerRadius = value;
			this.OnValueChanged();
		}
	}
	[System.Runtime.CompilerServices.SpecialName]
	public override ShapeKind2 GetKind()
	{
		return ShapeKind2.Surface;
	}
	/// <summary>
	/// All eight attributes are applied before Persister.ahi() and the base load run, so those
	/// later steps see the fields already filled.
	/// </summary>
	protected override void LoadChildNodes(System.Xml.XmlNode node)
	{
		this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993158)]);
		this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993176)]);
		this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993276)]);
		this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993268)]);
		this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993228)]);
		this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993224)]);
		this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993233)]);
		this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508994851)]);
		Persister.ahi();
		base.LoadChildNodes(node);
	}
	/// <summary>
	/// Every handled id leaves its field in a defined state: the parsed value, or a default when
	/// parsing fails. Ids not listed go to the base class.
	/// </summary>
	protected override void ApplyAttribute(int id, string value)
	{
		switch (id)
		{
		// On a failed parse the name is re-parsed from the same default string the constructor
		// uses, instead of being left half-written.
		case 41:
			if (!TextParsers.TryParseValueSpec(value, ref this.labelName))
			{
				TextParsers.TryParseValueSpec(StringTable.ResolveString(-1508993202), ref this.labelName);
			}
			break;
		case 42:
			if (!TextParsers.TryParseValueSpec(value, ref this.titleName))
			{
				TextParsers.TryParseValueSpec(StringTable.ResolveString(-1508993168), ref this.titleName);
			}
			break;
		// A failed length parse resets the field to zero.
		case 43:
			if (!TextParsers.TryParsePenSpec(value, ref this.opacity))
			{
				this.opacity = (LengthValue2)0f;
			}
			break;
		case 44:
			if (!TextParsers.TryParsePenSpec(value, ref this.cornerRadius))
			{
				this.cornerRadius = (LengthValue2)0f;
			}
			break;
		// The fallback is a ViewBox whose first argument is false and whose numbers are all zero.
		case 45:
			if (!TextParsers.TryParseNumericSpec(value, ref this.bounds))
			{
				this.bounds = new ViewBox(false, 0f, 0f, 0f, 0f);
			}
			break;
		case 46:
			if (!TextParsers.TryParseIconSpec(value, ref this.anchor))
			{
				this.anchor = new BorderSpec(false, default(Alignment), default(Alignment5));
			}
			break;
		case 72:
			if (!TextParsers.TryParsePenSpec(value, ref this.lineWidth))
			{
				this.lineWidth = (LengthValue2)0f;
			}
			break;
		case 73:
			if (!TextParsers.TryParsePenSpec(value, ref this.dashLength))
			{
				this.dashLength = (LengthValue2)0f;
			}
			break;
		default:
			base.ApplyAttribute(id, value);
			break;
		}
	}
	/// <summary>
	/// The fill object is cleared and its reference dropped before the base class clears its own
	/// children.
	/// </summary>
	protected override void ClearChildren()
	{
		if (this.fillBrush != null)
		{
			this.fillBrush.Clear();
			this.fillBrush = null;
		}
		base.ClearChildren();
	}
}
/// <summary>
/// Has the same structure and rules as Surface2, but uses a different family of value types and
/// parsers and calls OnChanged for notification.
/// </summary>
internal class Surface : CompositeElement {
	private SelectTool2 fillBrush;
	private SemanticVersion labelName;
	private SemanticVersion titleName;
	private RectangleValue bounds;
	private LayoutSpec anchor;
	private UnitValue lineWidth;
	private UnitValue dashLength;
	private UnitValue opacity;
	private UnitValue cornerRadius;
	/// <summary>
	/// The names are seeded from the same string-table entries that Surface2 uses.
	/// </summary>
	public Surface()
	{
		AttributeParser2.TryParseFyValue(StringTable.ResolveString(-1508993202), ref this.labelName);
		AttributeParser2.TryParseFyValue(StringTable.ResolveString(-1508993168), ref this.titleName);
	}
	public SelectTool2 GetFillBrush()
	{
		return this.fillBrush;
	}
	public void SetFillBrush(SelectTool2 value)
	{
		if (value != this.fillBrush)
		{
			this.fillBrush = value;
			this.OnChanged();
		}
	}
	public SemanticVersion GetLabelName()
	{
		return this.labelName;
	}
	public void SetLabelName(SemanticVersion value)
	{
		if (value != this.labelName)
		{
			this.labelName = value;
			this.OnChanged();
		}
	}
	public SemanticVersion GetTitleName()
	{
		return this.titleName;
	}
	public void SetTitleName(SemanticVersion value)
	{
		if (value != this.titleName)
		{
			this.titleName = value;
			this.OnChanged();
		}
	}
	public RectangleValue GetBounds3()
	{
		return this.bounds;
	}
	/// <summary>
	/// Only a real change, as judged by dal on RectangleValue, stores the value and raises
	/// OnChanged.
	/// </summary>
	public void SetBounds(RectangleValue value)
	{
		if (!value.dal(this.bounds))
		{
			this.bounds = value;
			this.OnChanged();
		}
	}
	public LayoutSpec GetAnchor()
	{
		return this.anchor;
	}
	public void SetAnchor(LayoutSpec value)
	{
		if (!value.cha(this.anchor))
		{
			this.anchor = value;
			this.OnChanged();
		}
	}
	public UnitValue GetLineWidth()
	{
		return this.lineWidth;
	}
	public void SetLineWidth(UnitValue value)
	{
		if ((float)value != (float)this.lineWidth)
		{
			this.lineWidth = value;
			this.OnChanged();
		}
	}
	public UnitValue GetDashLength()
	{
		return this.dashLength;
	}
	public void SetDashLength(UnitValue value)
	{
		if ((float)value != (float)this.dashLength)
		{
			this.dashLength = value;
			this.OnChanged();
		}
	}
	public UnitValue GetOpacity()
	{
		return this.opacity;
	}
	public void SetOpacity(UnitValue value)
	{
		if ((float)value != (float)this.opacity)
		{
			this.opacity = value;
			this.OnChanged();
		}
	}
	public UnitValue GetCornerRadius()
	{
		return this.cornerRadius;
	}
	public void SetCornerRadius(UnitValue value)
	{
		if ((float)value != (float)this.cornerRadius)
		{
			this.cornerRadius = value;
			this.OnChanged();
		}
	}
	[System.Runtime.CompilerServices.SpecialName]
	public override ElementKind3 GetKind()
	{
		return ElementKind3.Surface;
	}
	/// <summary>
	/// The order is the same as in Surface2: the eight attributes, then Context.eux(), then the
	/// base loader.
	/// </summary>
	protected override void LoadChildren(System.Xml.XmlNode node)
	{
		this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993158)]);
		this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993176)]);
		this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993276)]);
		this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993268)]);
		this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993228)]);
		this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993224)]);
		this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993233)]);
		this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508994851)]);
		Context.eux();
		base.LoadChildren(node);
	}
	/// <summary>
	/// Ids 41 to 46, 72 and 73 map to the same fallbacks as in Surface2; all other ids go to the
	/// base class.
	/// </summary>
	protected override void ApplyValue(int id, string value)
	{
		switch (id)
		{
		case 41:
			if (!AttributeParser2.TryParseFyValue(value, ref this.labelName))
			{
				AttributeParser2.TryParseFyValue(StringTable.ResolveString(-1508993202), ref this.labelName);
			}
			break;
		case 42:
			if (!AttributeParser2.TryParseFyValue(value, ref this.titleName))
			{
				AttributeParser2.TryParseFyValue(StringTable.ResolveString(-1508993168), ref this.titleName);
			}
			break;
		case 43:
			if (!AttributeParser2.TryParseUValue(value, ref this.opacity))
			{
				this.opacity = (UnitValue)0f;
			}
			break;
		case 44:
			if (!AttributeParser2.TryParseUValue(value, ref this.cornerRadius))
			{
				this.cornerRadius = (UnitValue)0f;
			}
			break;
		case 45:
			if (!AttributeParser2.TryParseHmValue(value, ref this.bounds))
			{
				this.bounds = new RectangleValue(false, 0f, 0f, 0f, 0f);
			}
			break;
		case 46:
			if (!AttributeParser2.TryParseFtValue(value, ref this.anchor))
			{
				this.anchor = new LayoutSpec(false, default(Alignment7), default(Alignment3));
			}
			break;
		case 72:
			if (!AttributeParser2.TryParseUValue(value, ref this.lineWidth))
			{
				this.lineWidth = (UnitValue)0f;
			}
			break;
		case 73:
			if (!AttributeParser2.TryParseUValue(value, ref this.dashLength))
			{
				this.dashLength = (UnitValue)0f;
			}
			break;
		default:
			base.ApplyValue(id, value);
			break;
		}
	}
	/// <summary>
	/// The fill tree is cleared before the reference is nulled, and both happen before the base
	/// clears the rest.
	/// </summary>
	protected override void ClearChildren()
	{
		if (this.fillBrush != null)
		{
			this.fillBrush.ClearTree();
			this.fillBrush = null;
		}
		base.ClearChildren();
	}
}
internal sealed partial class SelectTool : HandleHost {
	/// <summary>
	/// Set on every mouse-down to None, Resize, Move or Select; mouse-move and mouse-up branch on
	/// it.
	/// </summary>
	private SelectTool.DragMode dragMode;
	public SelectTool(DrawingCanvas canvas) : base(canvas)
	{
	}
	/// <summary>
	/// Returns null when there is no canvas.
	/// </summary>
	public CaptureSurface GetHitHandler()
	{
		if (this.canvas != null)
		{
			return this.canvas.GetRoot();
		}
		return null;
	}
	/// <summary>
	/// Returns the handle number 1 to 8 under the point, 0 if the point lies inside the shape's
	/// region but on no handle, and -1 otherwise.
	/// </summary>
	private int HitTestHandle(TransformableElement shape, System.Drawing.PointF point)
	{
		int handle;
		// Handles are checked before the body, so a handle that overlaps the shape wins over a
		// body hit.
		for (handle = 1; handle <= this.GetHandleCount(shape); handle++)
		{
			if (this.rq(shape, handle).IsVisible(point))
			{
				return handle;
			}
		}
		if (shape.GetRegion().IsVisible(point))
		{
			return 0;
		}
		return -1;
	}
	/// <summary>
	/// Handles are numbered clockwise from 1 at top-left: 2 top-middle, 3 top-right, 4
	/// right-middle, 5 bottom-right, 6 bottom-middle, 7 bottom-left, 8 left-middle.
	/// </summary>
	protected override int GetHandleCount(TransformableElement shape)
	{
		return 8;
	}
	/// <summary>
	/// An unknown handle number falls through the switch and returns the default point (0,0).
	/// </summary>
	protected override System.Drawing.PointF GetHandlePosition(TransformableElement shape, int handle)
	{
		System.Drawing.PointF point = default(System.Drawing.PointF);
		System.Drawing.RectangleF bounds = shape.GetBounds();
		// For bounds X=10, Width=100 the midpoint is 60; the edge-middle handles use this value.
		float centerX = bounds.X + bounds.Width / 2f;
		float centerY = bounds.Y + bounds.Height / 2f;
		switch (handle)
		{
		case 1:
			point.X = bounds.Left;
			point.Y = bounds.Top;
			break;
		case 2:
			point.X = centerX;
			point.Y = bounds.Top;
			break;
		case 3:
			point.X = bounds.Right;
			point.Y = bounds.Top;
			break;
		case 4:
			point.X = bounds.Right;
			point.Y = centerY;
			break;
		case 5:
			point.X = bounds.Right;
			point.Y = bounds.Bottom;
			break;
		case 6:
			point.X = centerX;
			point.Y = bounds.Bottom;
			break;
		case 7:
			point.X = bounds.Left;
			point.Y = bounds.Bottom;
			break;
		case 8:
			point.X = bounds.Left;
			point.Y = centerY;
			break;
		}
		return point;
	}
	/// <summary>
	/// Works out a scale factor from how far the dragged point is from the opposite edge, compared
	/// with the current size, then scales about the opposite handle.
	/// </summary>
	protected override void ResizeShape(TransformableElement shape, int handle, System.Drawing.PointF point)
	{
		System.Drawing.RectangleF bounds = shape.GetBounds();
		float scaleX = 1f;
		float scaleY = 1f;
		switch (handle)
		{
		case 1:
			// Corner handles use only the X distance for both axes, so the aspect ratio is kept.
			// Example: Left=10, Width=100, handle 3 dragged to X=60 gives (60-10)/100 = 0.5 for
			// both axes.
			scaleX = scaleY = (bounds.Right - point.X) / bounds.Width;
			break;
		case 2:
			scaleY = (bounds.Bottom - point.Y) / bounds.Height;
			break;
		case 3:
			scaleX = scaleY = (point.X - bounds.Left) / bounds.Width;
			break;
		case 4:
			scaleX = (point.X - bounds.Left) / bounds.Width;
			break;
		case 5:
			scaleX = scaleY = (point.X - bounds.Left) / bounds.Width;
			break;
		case 6:
			scaleY = (point.Y - bounds.Top) / bounds.Height;
			break;
		case 7:
			scaleX = scaleY = (bounds.Right - point.X) / bounds.Width;
			break;
		case 8:
			scaleX = (bounds.Right - point.X) / bounds.Width;
			break;
		}
		// A drag past the opposite edge would give a zero or negative scale, so it is clamped to
		// 0.1 to keep the shape from collapsing or flipping.
		if (scaleX <= 0f)
		{
			scaleX = 0.1f;
		}
		if (scaleY <= 0f)
		{
			scaleY = 0.1f;
		}
		// (handle + 3) % 8 + 1 picks the opposite handle as the fixed anchor: handle 3 gives 7,
		// handle 1 gives 5, handle 8 gives 4.
		shape.ScaleFromAnchor(scaleX, scaleY, (handle + 3) % 8 + 1);
	}
	/// <summary>
	/// Draws one LimeGreen fill per handle, using the region rq gives for that handle.
	/// </summary>
	public override void DrawHandles(TransformableElement shape, System.Windows.Forms.PaintEventArgs args)
	{
		for (int i = 1; i <= this.GetHandleCount(shape); i++)
		{
			// The transform is reset before each fill so the handles are drawn without any
			// transform left on the Graphics.
			args.Graphics.ResetTransform();
			args.Graphics.FillRegion(System.Drawing.Brushes.LimeGreen, this.rq(shape, i));
		}
	}
	/// <summary>
	/// The order of tests sets the priority: a handle of the single selected shape first, then any
	/// shape under the pointer, and otherwise a rubber-band selection.
	/// </summary>
	public override void OnMouseDown(System.Windows.Forms.MouseEventArgs e)
	{
		System.Drawing.Point location = e.Location;
		this.dragMode = SelectTool.DragMode.None;
		// Resize is offered only when exactly one shape is selected and it has a bitmap.
		if (this.canvas.GetShapes().Count == 1)
		{
			TransformableElement shape = this.canvas.GetShapes()[0];
			System.Drawing.Bitmap bitmap = shape.GetBitmap();
			if (bitmap != null)
			{
				this.pa = this.HitTestHandle(shape, location);
				if (this.pa >= 1 && this.pa <= this.GetHandleCount(shape))
				{
					this.dragMode = SelectTool.DragMode.Resize;
				}
			}
		}
		// Nothing was grabbed by handle, so the root's hit test decides between moving and band
		// selection.
		if (this.dragMode == SelectTool.DragMode.None)
		{
			TransformableElement hit = this.GetHitHandler().HitTest(location);
			if (hit != null)
			{
				this.dragMode = SelectTool.DragMode.Move;
				if (!this.canvas.ContainsShape(hit))
				{
					// A shape that is not yet selected is added, with the flag true when Shift
					// alone is held. A shape that is already selected is left as is, so the whole
					// selection moves.
					this.canvas.AddShapeNotify(hit, System.Windows.Forms.Control.ModifierKeys == System.Windows.Forms.Keys.Shift);
				}
			}
			else
			{
				// With Shift held, the AddShape(null) call is skipped before band selection
				// starts.
				if (System.Windows.Forms.Control.ModifierKeys != System.Windows.Forms.Keys.Shift)
				{
					this.canvas.AddShape(null);
				}
				this.dragMode = SelectTool.DragMode.Select;
			}
		}
		base.OnMouseDown(e);
	}
	/// <summary>
	/// Band mode erases the last frame and then selects in layer 1 within the rectangle. Move and
	/// resize modes ask the root to invalidate its layers.
	/// </summary>
	public override void OnMouseUp(System.Windows.Forms.MouseEventArgs e)
	{
		if (this.dragMode == SelectTool.DragMode.Select)
		{
			System.Drawing.Rectangle rectangle = System.Drawing.Rectangle.FromLTRB(this.pd.X, this.pd.Y, this.pc.X, this.pc.Y);
			// Drawing the same reversible frame a second time restores the pixels, which erases
			// the dashed band left by the last mouse-move.
			System.Windows.Forms.ControlPaint.DrawReversibleFrame(this.canvas.RectangleToScreen(rectangle), this.canvas.BackColor, System.Windows.Forms.FrameStyle.Dashed);
			this.canvas.SelectInLayerRectangle(1, rectangle, true);
		}
		else if (this.dragMode != SelectTool.DragMode.None)
		{
			this.GetHitHandler().InvalidateLayers();
		}
		base.OnMouseUp(e);
	}
	public override void OnMouseEnter(System.Windows.Forms.MouseEventArgs e)
	{
		base.OnMouseEnter(e);
	}
	/// <summary>
	/// Does nothing unless the canvas holds mouse capture, so moves without a pressed button are
	/// ignored.
	/// </summary>
	public override void OnMouseMove(System.Windows.Forms.MouseEventArgs e)
	{
		if (!this.canvas.Capture)
		{
			return;
		}
		System.Drawing.Point point = this.rw(e.Location);
		if (this.dragMode == SelectTool.DragMode.Select)
		{
			// The old frame is drawn again to erase it, and then the new frame is drawn from the
			// same origin to the current point.
			System.Drawing.Rectangle oldFrame = System.Drawing.Rectangle.FromLTRB(this.pd.X, this.pd.Y, this.pc.X, this.pc.Y);
			System.Drawing.Rectangle newFrame = System.Drawing.Rectangle.FromLTRB(this.pd.X, this.pd.Y, point.X, point.Y);
			System.Windows.Forms.ControlPaint.DrawReversibleFrame(this.canvas.RectangleToScreen(oldFrame), this.canvas.BackColor, System.Windows.Forms.FrameStyle.Dashed);
			System.Windows.Forms.ControlPaint.DrawReversibleFrame(this.canvas.RectangleToScreen(newFrame), this.canvas.BackColor, System.Windows.Forms.FrameStyle.Dashed);
		}
		else
		{
			float dx = (float)(point.X - this.pc.X);
			float dy = (float)(point.Y - this.pc.Y);
			// Without Shift, moves of less than 5 pixels on both axes are ignored. Because pc is
			// not updated on that early return, small moves add up until one axis reaches 5.
			if (System.Windows.Forms.Control.ModifierKeys != System.Windows.Forms.Keys.Shift && System.Math.Abs(dx) < 5f && System.Math.Abs(dy) < 5f)
			{
				return;
			}
			// Move translates every selected shape by the step since the last point. Resize
			// applies the absolute point to each shape through the grabbed handle.
			foreach (TransformableElement shape in this.canvas.GetShapes())
			{
				if (this.dragMode == SelectTool.DragMode.Move)
				{
					shape.Translate(dx, dy);
				}
				else if (this.pa > 0)
				{
					this.ResizeShape(shape, this.pa, point);
				}
			}
		}
		// Stored as the reference for the next step and, in band mode, for the frame to erase.
		this.pc = point;
	}
}
/// <summary>
/// Wraps a tree node and hands out a new SequenceWalker over it on each CreateAccessor call, so
/// walkers do not share position.
/// </summary>
internal sealed class ChildCollection {
	private TreeNode node;
	public ChildCollection(TreeNode node)
	{
		this.node = node;
	}
	public SequenceWalker CreateAccessor()
	{
		return new SequenceWalker(this.node);
	}
}
/// <summary>
/// Holds the result of TryParseFlags; parsed marks that a parse succeeded.
/// </summary>
internal struct Layout {
	public bool parsed;
	public Alignment4 shapeKind;
	public Anchor2 fillMode;
	/// <summary>
	/// Returns false for null input or for any token it does not recognise, and then leaves result
	/// untouched. A later alignment or mode token overrides an earlier one, and input made only of
	/// separators succeeds with None and Meet.
	/// </summary>
	public static bool TryParseFlags(string value, ref Layout result)
	{
		if (value == null)
		{
			return false;
		}
		Alignment4 align = Alignment4.None;
		Anchor2 mode = Anchor2.Meet;
		// Spaces, line breaks, tabs and commas all separate tokens; runs of separators give empty
		// tokens, which the loop skips.
		string[] tokens = value.Split(new char[]
		{
			' ',
			'\r',
			'\n',
			'\t',
			','
		});
		for (int i = 0; i < tokens.Length; i++)
		{
			string text = tokens[i];
			if (text == string.Empty)
			{
				continue;
			}
			if (text == StringTable.ResolveString(-1508991760))
			{
				align = Alignment4.None;
			}
			else if (text == StringTable.ResolveString(-1508997796))
			{
				align = Alignment4.XMinYMin;
			}
			else if (text == StringTable.ResolveString(-1508997811))
			{
				align = Alignment4.XMidYMin;
			}
			else if (text == StringTable.ResolveString(-1508997774))
			{
				align = Alignment4.XMaxYMin;
			}
			else if (text == StringTable.ResolveString(-1508997789))
			{
				align = Alignment4.XMinYMid;
			}
			else if (text == StringTable.ResolveString(-1508997872))
			{
				align = Alignment4.XMidYMid;
			}
			else if (text == StringTable.ResolveString(-1508997774))
			{
				align = Alignment4.XMaxYMid;
			}
			else if (text == StringTable.ResolveString(-1508997887))
			{
				align = Alignment4.XMinYMax;
			}
			else if (text == StringTable.ResolveString(-1508997834))
			{
				align = Alignment4.XMidYMax;
			}
			else if (text == StringTable.ResolveString(-1508997849))
			{
				align = Alignment4.XMaxYMax;
			}
			else if (text == StringTable.ResolveString(-1508997420))
			{
				mode = Anchor2.Meet;
			}
			else if (text == StringTable.ResolveString(-1508997415))
			{
				mode = Anchor2.Slice;
			}
			else
			{
				// One unknown token rejects the whole value, even if other tokens were valid.
				return false;
			}
		}
		// result is written only here, after every token has been accepted, so a failed parse
		// never leaves it partly updated.
		result.shapeKind = align;
		result.fillMode = mode;
		result.parsed = true;
		return true;
	}
}
