/*
 * Holds a color parse result: TryParseColor returns false on null text, parses into Color in
 * place, and sets HasColor only on success.
 */
using System.Drawing;

internal struct ColorParseState {

    public bool HasColor;
    public ColorSource Extra;
    public Color Color;

    public static bool TryParseColor(string text, ref ColorParseState state) {
        if (text == null) {
            return false;
        }
        bool v = ColorText.TryParseColor(text, ref state.Color);
        if (v) {
            state.HasColor = true;
        }
        return v;
    }
}
