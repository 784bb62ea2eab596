/// <summary>Unit of a length read by LengthValue2.TryParse.</summary>
internal enum HandleKind
{
	None,
	Pixels,
	Points,
	Picas,
	Percent,
	Em,
	Ex,
	Millimeters,
	Centimeters,
	Inches
}

/// <summary>Alignment part of a preserveAspectRatio value read by BorderSpec.TryParse.</summary>
internal enum Alignment
{
	None,
	XMinYMin,
	XMidYMin,
	XMaxYMin,
	XMinYMid,
	XMidYMid,
	XMaxYMid,
	XMinYMax,
	XMidYMax,
	XMaxYMax
}

/// <summary>Meet-or-slice part of a preserveAspectRatio value read by BorderSpec.TryParse.</summary>
internal enum Alignment5
{
	Meet,
	Slice
}

/// <summary>Where a ParsedShade's colour came from; nothing sets or reads it.</summary>
internal enum ColorSource2
{
}
