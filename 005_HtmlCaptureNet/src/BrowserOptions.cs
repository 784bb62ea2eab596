using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Syteren.HtmlCaptureNet;

internal struct BrowserOptions
{
    #region Private declarations

    public ParsedShade defaultOptions;

    public ParsedShade proxyOptions;

    public LengthValue2 cacheOptions;

    private Image backgroundImage;

    private static TransformableItem sharedItem = new LineElement();

    #endregion

    #region Parse methods

    public bool ParseOptions(string styles)
    {
        if (styles == null)
            return false;

        styles = styles.Trim();

        // At most one trailing character is removed here.
        if (styles.EndsWith(StringTable.ResolveString(-1508997728)))
            styles = styles.Substring(0, styles.Length - 1);

        foreach (var itemStyle in styles.Split(';'))
        {
            var pair = itemStyle.Split(':');
            // An entry without exactly one colon, or with an empty name, rejects the whole string.
            // Options parsed from earlier entries stay set. A value that itself contains a colon
            // is rejected.
            if (pair.Length != 2
                || pair[0].Trim() == string.Empty)
            {
                return false;
            }

            var id = NameRegistry.GetId(pair[0].Trim());
            var val = pair[1].Trim();
            // An empty value is skipped rather than treated as an error.
            if (val == string.Empty)
            {
                continue;
            }

            switch (id)
            {
            case 175:
            {
                // The first value wins. Later duplicates, and anything already set before this
                // call, are kept as is.
                if (defaultOptions.HasValue)
                    break;

                TextParsers.TryParseDimensionSpec(val, ref defaultOptions);
                break;
            }
            case 190:
            {
                if (cacheOptions.hasValue)
                    break;

                TextParsers.TryParsePenSpec(val, ref cacheOptions);
                break;
            }
            case 183:
            {
                if (proxyOptions.HasValue)
                    break;
                TextParsers.TryParseDimensionSpec(val, ref proxyOptions);
                break;
            }
            } // switch.
        } // foreach.
        // True only means every entry was well formed. A value the parsers could not read still
        // counts.
        return true;
    }
    #endregion

    #region Item style

    // ParseOptions fills defaultOptions from id 175, proxyOptions from id 183 and cacheOptions
    // from id 190: the fill colour, the line colour and the line width an item paints with.
    public ParsedShade FillStyle
    {
        get { return defaultOptions; }
    }

    public ParsedShade LineStyle
    {
        get { return proxyOptions; }
    }

    public LengthValue2 LineWidth
    {
        get { return cacheOptions; }
    }

    /// <summary>
    /// Reads an item's style from its element: the two attributes the item itself passes over
    /// (ids 12 and 160) hold "name:value;..." lists that ParseOptions takes in.
    /// </summary>
    public void LoadItem(TransformableItem item, System.Xml.XmlNode node)
    {
        foreach (int id in new int[] { 12, 160 })
        {
            System.Xml.XmlAttribute attribute = node.Attributes[NameRegistry.GetName(id)];
            if (attribute != null)
                ParseOptions(attribute.Value);
        }
    }
    #endregion
}
