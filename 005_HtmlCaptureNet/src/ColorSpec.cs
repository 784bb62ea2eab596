using System.Drawing;

/// <summary>
/// SetOption用のコンテナ
/// </summary>
internal struct ColorSpec
{
    /// <summary>
    /// Background指定が行われているか
    /// </summary>
    public bool HasColor;
    /// <summary>
    /// モード(color/image)
    /// </summary>
    public BackgroundMode border;
    /// <summary>
    /// 色
    /// </summary>
    public Color Color;
    /// <summary>
    /// 設定文字列から色を解析して ColorSpec に設定するファクトリ
    /// </summary>
    public static bool TryParseColorSpec(string paramstr, ref ColorSpec optionals)
    {
        // A null string is rejected before any parsing, and the spec is left unchanged.
        if(paramstr == null)
            return false;

        // On a failed parse, HasColor is left as it was. Color may still have been written by the
        // parser.
        if (ColorParser.TryParseColor(paramstr, ref optionals.Color))
        {
            optionals.HasColor = true;
            return true;
        }

        return false;
    }
}
