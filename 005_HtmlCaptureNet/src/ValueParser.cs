/// <summary>
/// Converts attribute text into booleans, floats, transform matrices, polyline geometry and, by
/// forwarding, several other value types. Each method returns false for null or unreadable text and
/// true on success. Numbers read here use the invariant culture, so a decimal point, not a comma,
/// separates the fraction.
/// </summary>
internal sealed class ValueParser
{
  public static bool TryParseBool(string text, ref bool result)
  {
    // Leading and trailing whitespace is ignored, and only the two table strings match, compared
    // exactly. Any other text returns false and leaves result unchanged.
    if (text != null)
    {
      text = text.Trim();
      if (text == StringTable.ResolveString(-1508994697))
      {
        result = true;
      }
      else
      {
        if (text != StringTable.ResolveString(-1508994696))
        {
          return false;
        }

        result = false;
      }

      return true;
    }

    return false;
  }

  public static bool TryParseFloat(string text, ref float result)
  {
    if (text != null)
    {
      text = text.Trim();
      // float.Parse throws before assigning, so result keeps its old value on failure. With the
      // invariant culture, "1.5" reads as 1.5 on any machine.
      try
      {
        result = float.Parse(text, System.Globalization.CultureInfo.InvariantCulture);
      }
      catch
      {
        return false;
      }

      return true;
    }

    return false;
  }

  public static bool TryParseTransform(string text, ref System.Drawing.Drawing2D.Matrix matrix)
  {
    if (text == null)
    {
      return false;
    }

    // values is shared by all forms in the string, and only its first count entries are filled for
    // the current form.
    int pos = 0;
    float[] values = new float[6];
    while (pos < text.Length)
    {
      while (pos < text.Length && char.IsWhiteSpace(text[pos]))
      {
        pos++;
      }

      System.Text.StringBuilder name = new System.Text.StringBuilder();
      while (pos < text.Length && (char.IsLetterOrDigit(text[pos]) || text[pos] == '-'))
      {
        name.Append(text[pos++]);
      }

      // A form name of 32 or more characters rejects the whole string.
      if (name.Length >= 32)
      {
        return false;
      }

      while (pos < text.Length && char.IsWhiteSpace(text[pos]))
      {
        pos++;
      }

      if (pos >= text.Length || text[pos] != '(')
      {
        return false;
      }

      pos++;
      int close = text.IndexOf(')', pos);
      // A missing ')' gives -1, and empty parentheses give close == pos, so both cases are
      // rejected.
      if (close <= pos)
      {
        return false;
      }

      string arguments = text.Substring(pos, close - pos);
      int count = 0;
      try
      {
        foreach (string part in arguments.Split(new char[]{' ', '\r', '\n', '\t', ','}))
        {
          if (!(part == string.Empty))
          {
            // A seventh number overflows the six-entry array. The IndexOutOfRangeException is
            // caught below and returns false, as any unparseable number does.
            values[count++] = float.Parse(part, System.Globalization.CultureInfo.InvariantCulture);
          }
        }
      }
      catch
      {
        return false;
      }

      // matrix is changed in place, so earlier forms stay applied even when a later form fails and
      // false is returned.
      pos = close + 1;
      if (name.ToString() == StringTable.ResolveString(-1508994708))
      {
        if (count != 6)
        {
          return false;
        }

        // This form is composed with any transforms applied before it in the same string.
        matrix.Multiply(new System.Drawing.Drawing2D.Matrix(values[0], values[1], values[2], values[3], values[4], values[5]));
      }
      else if (name.ToString() == StringTable.ResolveString(-1508994797))
      {
        // A single argument here sets the second value to 0, so one number moves along x only.
        if (count == 1)
        {
          values[1] = 0f;
        }
        else if (count != 2)
        {
          return false;
        }

        // Matrix.Translate, Scale and Rotate use MatrixOrder.Prepend by default, so each form is
        // combined in front of those before it.
        matrix.Translate(values[0], values[1]);
      }
      else if (name.ToString() == StringTable.ResolveString(-1508994813))
      {
        if (count == 1)
        {
          // One argument is used for both axes, so a single 2 scales both x and y by 2.
          values[1] = values[0];
        }
        else if (count != 2)
        {
          return false;
        }

        matrix.Scale(values[0], values[1]);
      }
      else if (name.ToString() == StringTable.ResolveString(-1508994761))
      {
        // One argument rotates by that many degrees about the origin. Three arguments rotate by
        // the first about the point given by the other two, and any other count fails.
        switch (count)
        {
          case 1:
          case 3:
          {
            if (count == 3)
            {
              matrix.RotateAt(values[0], new System.Drawing.PointF(values[1], values[2]));
              break;
            }

            matrix.Rotate(values[0]);
            break;
          }

          default:
          {
            return false;
          }
        }
      }
      else if (name.ToString() == StringTable.ResolveString(-1508994758))
      {
        if (count != 1)
        {
          return false;
        }

        // The angle is in degrees and becomes a shear factor through its tangent. For example, 45
        // gives tan(π/4) = 1, so x shifts by 1 times y.
        matrix.Shear((float)System.Math.Tan(values[0] * System.Math.PI / 180.0), 0f);
      }
      else if (name.ToString() == StringTable.ResolveString(-1508994770))
      {
        if (count != 1)
        {
          return false;
        }

        // Same conversion as above, but the factor shears y in proportion to x.
        matrix.Shear(0f, (float)System.Math.Tan(values[0] * System.Math.PI / 180.0));
      }
      else
      {
        return false;
      }

      // Whitespace after a form is skipped, so a trailing space does not start another form. An
      // empty string skips the loop and returns true with matrix untouched.
      while (pos < text.Length && char.IsWhiteSpace(text[pos]))
      {
        pos++;
      }
    }

    return true;
  }

  public static bool TryParsePath(string text, System.Drawing.Drawing2D.GraphicsPath path)
  {
    if (text != null)
    {
      if (path == null)
      {
        return false;
      }

      // Numbers are read in x, y pairs. The first pair only sets the start, and each later pair
      // adds a line from the previous point. For "0,0 10,0 10,10", two lines are added:
      // (0,0)-(10,0) and (10,0)-(10,10). A lone trailing number is read into x but never drawn.
      bool expectX = true;
      bool firstPoint = true;
      float x = 0f;
      float y = 0f;
      float lastX = 0f;
      float lastY = 0f;
      PerformanceTimer.Start(StringTable.ResolveString(-1508994834));
      try
      {
        string[] parts = text.Split(new char[]{' ', '\n', '\r', '\t', ','});
        int index = 0;
        while (index < parts.Length)
        {
          string part = parts[index];
          // Split leaves empty strings between adjacent separators, so ", " yields two of them,
          // and these are skipped.
          if (!(part == string.Empty))
          {
            if (expectX)
            {
              x = float.Parse(part, System.Globalization.CultureInfo.InvariantCulture);
              expectX = false;
            }
            else
            {
              y = float.Parse(part, System.Globalization.CultureInfo.InvariantCulture);
              if (!firstPoint)
              {
                path.AddLine(lastX, lastY, x, y);
              }
              else
              {
                firstPoint = false;
              }

              lastX = x;
              lastY = y;
              expectX = true;
            }
          }

          index++;
        }
      }
      catch
      {
        // Lines added before the bad number stay in path when false is returned.
        return false;
      }

      PerformanceTimer.Stop(StringTable.ResolveString(-1508994834));
      return true;
    }

    return false;
  }

  /// <summary>
  /// This and the remaining methods forward to each value type's own parser and return its result
  /// unchanged.
  /// </summary>
  public static bool TryParseDvValue(string text, ref VersionNumber result)
  {
    return VersionNumber.TryParse(text, ref result);
  }

  public static bool TryParseNoValue(string text, ref CssLength result)
  {
    return CssLength.TryParse(text, ref result);
  }

  public static bool TryParseFkValue(string text, ref RectValue result)
  {
    return RectValue.TryParseRect(text, ref result);
  }

  public static bool TryParseBValue(string text, ref FillStyle result)
  {
    return FillStyle.TryParse(text, ref result);
  }

  public static bool TryParsePathValue(string text, System.Drawing.Drawing2D.GraphicsPath path)
  {
    return SvgPathParser.ParsePathData(text, path);
  }

  public static bool TryParseBuValue(string text, ref ColorSpec2 result)
  {
    return ColorSpec2.TryParse(text, ref result);
  }

  public ValueParser()
  {
  }
}
