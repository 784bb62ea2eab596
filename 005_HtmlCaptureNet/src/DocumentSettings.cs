using System;
using System.Xml;

/// <summary>
/// Settings node holding styles, stroke, fill and margins of a document.
/// </summary>
internal class DocumentSettings : CompositeShape
{
	private PointerTool rootNode;
	private VersionNumber primaryStyle;
	private VersionNumber secondaryStyle;
	private RectValue strokeStyle;
	private FillStyle fillStyle;
	private CssLength marginTop;
	private CssLength marginBottom;
	private CssLength marginLeft;
	private CssLength marginRight;

	/// <summary>
	/// Constructor.
	/// </summary>
	public DocumentSettings ()
	{
		// Both styles start from fixed default strings, the same ones ApplyAttribute falls back to
		// when a value fails to parse.
		ValueParser.TryParseDvValue (StringTable.ResolveString (-1508993202), ref primaryStyle);
		ValueParser.TryParseDvValue (StringTable.ResolveString (-1508993168), ref secondaryStyle);
	}
	
	/// <summary>
	/// Root node.
	/// </summary>
	public PointerTool GetRootNode ()
	{
		return rootNode;
	}
	
	/// <summary>
	/// Set the root node.
	/// </summary>
	public void SetRootNode (PointerTool value)
	{
		// Change is signalled only when a different instance is set; comparison is by reference,
		// not by content.
		if (!object.ReferenceEquals (value, rootNode)) {
			rootNode = value;
			RaiseChanged ();
		}
	}
	
	/// <summary>
	/// Primary style.
	/// </summary>
	public VersionNumber GetPrimaryStyle ()
	{
		return primaryStyle;
	}
	
	/// <summary>
	/// Set the primary style.
	/// </summary>
	public void SetPrimaryStyle (VersionNumber value)
	{
		// Each setter signals a change only when the value differs, so setting an equal value
		// raises nothing.
		if (value != primaryStyle) {
			primaryStyle = value;
			RaiseChanged ();
		}
	}
	
	/// <summary>
	/// Secondary style.
	/// </summary>
	public VersionNumber GetSecondaryStyle ()
	{
		return secondaryStyle;
	}
	
	/// <summary>
	/// Set the secondary style.
	/// </summary>
	public void SetSecondaryStyle (VersionNumber value)
	{
		if (value != secondaryStyle) {
			secondaryStyle = value;
			RaiseChanged ();
		}
	}
	
	/// <summary>
	/// Stroke style.
	/// </summary>
	public RectValue GetStrokeStyle ()
	{
		return strokeStyle;
	}
	
	/// <summary>
	/// Set the stroke style.
	/// </summary>
	public void SetStrokeStyle (RectValue value)
	{
		// EqualsValue is called on the incoming value, so value must not be null.
		if (!value.EqualsValue (strokeStyle)) {
			strokeStyle = value;
			RaiseChanged ();
		}
	}
	
	/// <summary>
	/// Fill style.
	/// </summary>
	public FillStyle GetFillStyle ()
	{
		return fillStyle;
	}
	
	/// <summary>
	/// Set the fill style.
	/// </summary>
	public void SetFillStyle (FillStyle value)
	{
		if (!value.EqualsValue (fillStyle)) {
			fillStyle = value;
			RaiseChanged ();
		}
	}
	
	/// <summary>
	/// Top margin.
	/// </summary>
	public CssLength GetMarginTop ()
	{
		return marginTop;
	}
	
	/// <summary>
	/// Set the top margin.
	/// </summary>
	public void SetMarginTop (CssLength value)
	{
		// Margins are compared as floats, so two lengths that convert to the same float count as
		// equal and raise nothing.
		if ((float)value != (float)marginTop) {
			marginTop = value;
			RaiseChanged ();
		}
	}
	
	/// <summary>
	/// Bottom margin.
	/// </summary>
	public CssLength GetMarginBottom ()
	{
		return marginBottom;
	}
	
	/// <summary>
	/// Set the bottom margin.
	/// </summary>
	public void SetMarginBottom (CssLength value)
	{
		if ((float)value != (float)marginBottom) {
			marginBottom = value;
			RaiseChanged ();
		}
	}
	
	/// <summary>
	/// Left margin.
	/// </summary>
	public CssLength GetMarginLeft ()
	{
		return marginLeft;
	}
	
	/// <summary>
	/// Set the left margin.
	/// </summary>
	public void SetMarginLeft (CssLength value)
	{
		if ((float)value != (float)marginLeft) {
			marginLeft = value;
			RaiseChanged ();
		}
	}
	
	/// <summary>
	/// Right margin.
	/// </summary>
	public CssLength GetMarginRight ()
	{
		return marginRight;
	}
	
	/// <summary>
	/// Set the right margin.
	/// </summary>
	public void SetMarginRight (CssLength value)
	{
		if ((float)value != (float)marginRight) {
			marginRight = value;
			RaiseChanged ();
		}
	}

	/// <summary>
	/// Identifies the node type.
	/// </summary>
	public override ElementKind2 GetNodeKind ()
	{
		return ElementKind2.DocumentSettings;
	}

	/// <summary>
	/// Internally used to read the attributes of the node.
	/// </summary>
	/// <param name='node'>
	/// XmlNode.
	/// </param>
	protected override void LoadChildren (XmlNode node)
	{
		// Each known attribute is read before the base class loads the rest.
		ReadAttribute (node.Attributes [StringTable.ResolveString (-1508993158)]);
		ReadAttribute (node.Attributes [StringTable.ResolveString (-1508993176)]);
		ReadAttribute (node.Attributes [StringTable.ResolveString (-1508993276)]);
		ReadAttribute (node.Attributes [StringTable.ResolveString (-1508993268)]);
		ReadAttribute (node.Attributes [StringTable.ResolveString (-1508993228)]);
		ReadAttribute (node.Attributes [StringTable.ResolveString (-1508993224)]);
		ReadAttribute (node.Attributes [StringTable.ResolveString (-1508993233)]);
		ReadAttribute (node.Attributes [StringTable.ResolveString (-1508994851)]);
		Diagnostics2.Record ();
		// The base call comes after the attributes, so the base sees the settings already applied.
		base.LoadChildren (node);
	}
	
	/// <summary>
	/// Internally used to apply a single attribute.
	/// </summary>
	/// <param name='attributeId'>
	/// Attribute id.
	/// </param>
	/// <param name='attributeValue'>
	/// Attribute value.
	/// </param>
	protected override void ApplyAttribute (int attributeId, string attributeValue)
	{
		switch (attributeId) {
		case 41:
			// Any value that fails to parse resets the field to its default rather than keeping
			// the previous value; no change signal is raised here.
			if (!ValueParser.TryParseDvValue (attributeValue, ref primaryStyle)) {
				ValueParser.TryParseDvValue (StringTable.ResolveString (-1508993202), ref primaryStyle);
			}
			break;
		case 42:
			if (!ValueParser.TryParseDvValue (attributeValue, ref secondaryStyle)) {
				ValueParser.TryParseDvValue (StringTable.ResolveString (-1508993168), ref secondaryStyle);
			}
			break;
		case 43:
			if (!ValueParser.TryParseNoValue (attributeValue, ref marginLeft)) {
				// An unparsable margin becomes zero.
				marginLeft = (CssLength)0f;
			}
			break;
		case 44:
			if (!ValueParser.TryParseNoValue (attributeValue, ref marginRight)) {
				marginRight = (CssLength)0f;
			}
			break;
		case 45:
			if (!ValueParser.TryParseFkValue (attributeValue, ref strokeStyle)) {
				// An unparsable stroke becomes a disabled stroke with all four values at zero.
				strokeStyle = new RectValue (false, 0f, 0f, 0f, 0f);
			}
			break;
		case 46:
			if (!ValueParser.TryParseBValue (attributeValue, ref fillStyle)) {
				fillStyle = new FillStyle (false, default (Alignment6), default (Anchor));
			}
			break;
		case 72:
			if (!ValueParser.TryParseNoValue (attributeValue, ref marginTop)) {
				marginTop = (CssLength)0f;
			}
			break;
		case 73:
			if (!ValueParser.TryParseNoValue (attributeValue, ref marginBottom)) {
				marginBottom = (CssLength)0f;
			}
			break;
		default:
			// Ids not handled here go to the base class.
			base.ApplyAttribute (attributeId, attributeValue);
			break;
		}
	}

	/// <summary>
	/// Cleanup.
	/// </summary>
	protected override void ClearChildren ()
	{
		if (rootNode != null) {
			// The root node is cleared before the reference is dropped, then the base cleans up.
			rootNode.Clear ();
			rootNode = null;
		}
		base.ClearChildren ();
	}
}
