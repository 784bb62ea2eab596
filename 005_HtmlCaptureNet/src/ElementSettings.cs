/*
 * Holds a group's settings: model, start and end arrows, border, shadow, two offsets and a min/max
 * pair. Each setter raises a change only when the value differs, using reference identity for the
 * model, != for arrows, EqualsValue for border and shadow, and float comparison for measurements.
 * Loading reads eight attributes and flushes the serializer before base loading runs.
 * ApplyAttributeId maps ids to fields and resets a field to its default when its value fails to
 * parse.
 */
using System.Xml;

internal class ElementSettings: GroupElement
{
	GroupShape model;
	PatchVersion startArrow;
	PatchVersion endArrow;
	BoundsValue2 border;
	CaptureOptions shadow;
	Measurement offsetX;
	Measurement offsetY;
	Measurement minValue;
	Measurement maxValue;
	
	/// <summary>
	/// The arrows start from the same default strings that ApplyAttributeId falls back to, so a
	/// failed parse restores the constructed state.
	/// </summary>
	public ElementSettings ()
	{
		AttributeParser.TryParseFill (StringTable.ResolveString (-1508993202), ref startArrow);
		AttributeParser.TryParseFill (StringTable.ResolveString (-1508993168), ref endArrow);
	}
	
	public GroupShape GetModel ()
	{
		return model;
	}
	
	public void SetModel (GroupShape value)
	{
		// Compares by reference, so an equal but distinct model still raises a change.
		if (ReferenceEquals (value, model)) return;
		model = value;
		RaiseChanged ();
	}
	
	public PatchVersion GetStartArrow ()
	{
		return startArrow;
	}
	
	public void SetStartArrow (PatchVersion value)
	{
		if (value != startArrow) {
			startArrow = value;
			RaiseChanged ();
		}
	}
	
	public PatchVersion GetEndArrow ()
	{
		return endArrow;
	}
	
	public void SetEndArrow (PatchVersion value)
	{
		if (value != endArrow) {
			endArrow = value;
			RaiseChanged ();
		}
	}
	
	public BoundsValue2 GetBorder ()
	{
		return border;
	}
	
	public void SetBorder (BoundsValue2 value)
	{
		if (value.EqualsValue (border)) return;
		border = value;
		RaiseChanged ();
	}
	
	public CaptureOptions GetShadow ()
	{
		return shadow;
	}
	
	public void SetShadow (CaptureOptions value)
	{
		if (value.EqualsValue (shadow)) return;
		shadow = value;
		RaiseChanged ();
	}
	
	public Measurement GetOffsetX ()
	{
		return offsetX;
	}
	
	public void SetOffsetX (Measurement value)
	{
		// Compared through float conversion: values with the same float are treated as unchanged
		// and raise nothing.
		if ((float) value == (float) offsetX) return;
		offsetX = value;
		RaiseChanged ();
	}
	
	public Measurement GetOffsetY ()
	{
		return offsetY;
	}
	
	public void SetOffsetY (Measurement value)
	{
		if ((float) value == (float) offsetY) return;
		offsetY = value;
		RaiseChanged ();
	}
	
	public Measurement GetMinValue ()
	{
		return minValue;
	}
	
	public void SetMinValue (Measurement value)
	{
		if ((float) value == (float) minValue) return;
		minValue = value;
		RaiseChanged ();
	}
	
	public Measurement GetMaxValue ()
	{
		return maxValue;
	}
	
	public void SetMaxValue (Measurement value)
	{
		if ((float) value == (float) maxValue) return;
		maxValue = value;
		RaiseChanged ();
	}
	
	public override NodeKind GetKind ()
	{
		return NodeKind.Settings;
	}
	
	protected override void LoadChildren (XmlNode node)
	{
		// The attributes are read in this fixed order. Flush runs after all eight and before
		// base.LoadChildren.
		LoadAttribute (node.Attributes[StringTable.ResolveString (-1508993158)]);
		LoadAttribute (node.Attributes[StringTable.ResolveString (-1508993176)]);
		LoadAttribute (node.Attributes[StringTable.ResolveString (-1508993276)]);
		LoadAttribute (node.Attributes[StringTable.ResolveString (-1508993268)]);
		LoadAttribute (node.Attributes[StringTable.ResolveString (-1508993228)]);
		LoadAttribute (node.Attributes[StringTable.ResolveString (-1508993224)]);
		LoadAttribute (node.Attributes[StringTable.ResolveString (-1508993233)]);
		LoadAttribute (node.Attributes[StringTable.ResolveString (-1508994851)]);
		serializer.Flush ();
		base.LoadChildren (node);
	}
	
	protected override void ApplyAttributeId (int id, string value)
	{
		switch (id) {
		// Ids 41–46, 72 and 73 belong to this class. Any other id goes to the base class.
		case 41:
			if (!AttributeParser.TryParseFill (value, ref startArrow))
				AttributeParser.TryParseFill (StringTable.ResolveString (-1508993202), ref startArrow);
			break;
		case 42:
			if (!AttributeParser.TryParseFill (value, ref endArrow))
				AttributeParser.TryParseFill (StringTable.ResolveString (-1508993168), ref endArrow);
			break;
		case 43:
			// On a failed parse the measurement falls back to zero rather than keeping its
			// previous value.
			if (!AttributeParser.TryParseStroke (value, ref minValue))
				minValue = (Measurement) 0f;
			break;
		case 44:
			if (!AttributeParser.TryParseStroke (value, ref maxValue))
				maxValue = (Measurement) 0f;
			break;
		case 45:
			// On a failed parse the border becomes an all-false, all-zero value, and the shadow
			// becomes None/None in the next case.
			if (!AttributeParser.TryParseFont (value, ref border))
				border = new BoundsValue2 (false, 0f, 0f, 0f, 0f);
			break;
		case 46:
			if (!AttributeParser.TryParseDash (value, ref shadow))
				shadow = new CaptureOptions (false, CaptureMode.None, CaptureScope.None);
			break;
		case 72:
			if (!AttributeParser.TryParseStroke (value, ref offsetX))
				offsetX = (Measurement) 0f;
			break;
		case 73:
			if (!AttributeParser.TryParseStroke (value, ref offsetY))
				offsetY = (Measurement) 0f;
			break;
		default:
			base.ApplyAttributeId (id, value);
			break;
		}
	}
	
	protected override void ClearChildren ()
	{
		// The model is cleared before the reference is dropped.
		if (model != null) {
			model.Clear ();
			model = null;
		}
		base.ClearChildren ();
	}
}
