/*
 * Parses a semicolon-separated list of name:value declarations into three style fields. It keeps
 * the first value given for each field and ignores other names.
 */
using System;
using System.Drawing;

internal struct StyleSheet
{
  public ColorSpec Primary;
  public ColorSpec Secondary;
  public UnitValue Options;
  private Image image;
  private static CanvasItem defaultItem = new GroupElement2();

  /// <summary>
  /// A segment without exactly one colon, or with an empty name, returns false after earlier fields
  /// may already have been set. For example, "a:1;;b:2" fails on the empty segment, and so does any
  /// value that contains a colon. Empty values are skipped.
  /// </summary>
  public bool TryParse(string s)
  {
    if (s == null) return false;
    string cda;
    cda = s.Trim();
    if (cda.EndsWith(StringTable.ResolveString(-1508997728))) cda = cda.Substring(0, cda.Length - 1);
    var ca = cda.Split(';');
    foreach (var cs in ca)
    {
      var c = cs.Split(':');
      if (c.Length != 2 || c[0].Trim() == string.Empty) return false;
      var prop = StringTable3.GetIndex(c[0].Trim());
      var s2 = c[1].Trim();
      if (s2 == string.Empty) continue;
      switch (prop)
      {
        case 183:
          if (!Secondary.HasColor) AttributeParser2.TryParseBoValue(s2, ref Secondary);
          break;
        case 190:
          if (!Options.hasValue) AttributeParser2.TryParseUValue(s2, ref Options);
          break;
        case 175:
          if (!Primary.HasColor) AttributeParser2.TryParseBoValue(s2, ref Primary);
          break;
      }
    }
    return true;
  }
}
