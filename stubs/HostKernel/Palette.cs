// Stand-in for the host kernel's palette: ten named colours that objects refer to by name, and
// the colour strings the parts pass ("GlobalColor2", "GlobalColor1:80;32", "ARGB:80FF0000" ...).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Text;

namespace LMHypKernelWrp11
{
    public class PaletteColor
    {
        public string Name;
        public int R, G, B;
        /// <summary>Transparency in percent: 0 opaque, 100 invisible.</summary>
        public int Transp;
        public PaletteColor Clone() => (PaletteColor)MemberwiseClone();
    }

    public partial class CLMKernel
    {
        private readonly List<PaletteColor> m_palette = new List<PaletteColor>
        {
            new PaletteColor { Name = "GlobalColor1", R = 51, G = 102, B = 153 },
            new PaletteColor { Name = "GlobalColor2", R = 102, G = 153, B = 204 },
            new PaletteColor { Name = "GlobalRollover", R = 255, G = 153, B = 0 },
            new PaletteColor { Name = "GlobalSelect", R = 204, G = 51, B = 0 },
            new PaletteColor { Name = "Color5", R = 0, G = 0, B = 0 },
            new PaletteColor { Name = "Color6", R = 255, G = 255, B = 255 },
            new PaletteColor { Name = "Color7", R = 128, G = 128, B = 128 },
            new PaletteColor { Name = "Color8", R = 0, G = 128, B = 0 },
            new PaletteColor { Name = "Color9", R = 128, G = 0, B = 128 },
            new PaletteColor { Name = "Color10", R = 255, G = 255, B = 153 },
        };

        private string m_paletteFilename = "";

        /// <summary>The palette file (.LMPAL) the page's colours come from: choosing one takes its colours.</summary>
        public string PaletteFilename
        {
            get => m_paletteFilename;
            set
            {
                m_paletteFilename = value ?? "";
                if (File.Exists(m_paletteFilename)) LoadTemplateColors(m_paletteFilename);
            }
        }

        /// <summary>Reads the "name opacity r g b" lines that SaveTemplateColors writes.</summary>
        private void LoadTemplateColors(string filename)
        {
            var colours = new List<PaletteColor>();
            foreach (string line in File.ReadAllLines(filename))
            {
                string[] p = line.Trim().Split(' ');
                if (p.Length == 5 && int.TryParse(p[1], out int opacity) && int.TryParse(p[2], out int r) && int.TryParse(p[3], out int g) && int.TryParse(p[4], out int b))
                    colours.Add(new PaletteColor { Name = p[0], Transp = 100 - opacity, R = r, G = g, B = b });
            }
            if (colours.Count == 0) return;
            m_palette.Clear();
            m_palette.AddRange(colours);
            RaiseChanged();
        }

        public int GetNMaskColor() => m_palette.Count;

        public void GetMaskColorAt(int index, out int r, out int g, out int b, out int transp, out string name)
        {
            var c = m_palette[index];
            r = c.R; g = c.G; b = c.B; transp = c.Transp; name = c.Name;
        }

        public void SetMaskColorAt(int index, int r, int g, int b, int transp, string name)
        {
            m_palette[index] = new PaletteColor { Name = name, R = r, G = g, B = b, Transp = transp };
            RaiseChanged();
        }

        public void AddMaskColor(int r, int g, int b, int transp, string name)
        {
            m_palette.Add(new PaletteColor { Name = name, R = r, G = g, B = b, Transp = transp });
        }

        public void RemoveMaskColor(int index) => m_palette.RemoveAt(index);

        /// <summary>Writes the palette: "MASKCOLOR {", a "name opacity r g b" line a colour, "}".</summary>
        public void SaveTemplateColors(string filename)
        {
            var sb = new StringBuilder("MASKCOLOR {\r\n");
            foreach (var c in m_palette)
                sb.Append(c.Name).Append(' ').Append(100 - c.Transp).Append(' ').Append(c.R).Append(' ').Append(c.G).Append(' ').Append(c.B).Append("\r\n");
            sb.Append("}\r\n");
            File.WriteAllText(filename, sb.ToString(), Encoding.UTF8);
            m_paletteFilename = filename;
        }

        /// <summary>
        /// Resolves a colour string. "ARGB:AARRGGBB" is a colour of its own, optionally followed by
        /// two hex digits of luminosity; a palette name may be followed by ":AA" (its alpha) and
        /// ";LL" (its luminosity in percent, hex). Gives the opacity (0..1), the colour, and its
        /// luminosity in percent; an unknown name gives opaque black.
        /// </summary>
        public void FindColorInPalette(string color, out double alpha, out int r, out int g, out int b, out int lum, int flag)
        {
            color = color ?? "";
            int a = 255;
            int lumHex = -1;
            r = g = b = 0;
            if (color.StartsWith("ARGB:") && color.Length >= 13)
            {
                a = Hex(color, 5); r = Hex(color, 7); g = Hex(color, 9); b = Hex(color, 11);
                if (color.Length >= 15) lumHex = Hex(color, 13);
            }
            else
            {
                string name = color;
                int semi = name.IndexOf(';');
                if (semi >= 0) { lumHex = Hex(name, semi + 1); name = name.Substring(0, semi); }
                int colon = name.IndexOf(':');
                string alphaHex = null;
                if (colon >= 0) { alphaHex = name.Substring(colon + 1); name = name.Substring(0, colon); }
                var c = m_palette.Find(p => p.Name == name);
                if (c != null)
                {
                    r = c.R; g = c.G; b = c.B;
                    a = (int)Math.Round(255 * (100 - c.Transp) / 100.0);
                }
                if (!string.IsNullOrEmpty(alphaHex)) a = Hex(alphaHex, 0);
            }
            var col = Color.FromArgb(r, g, b);
            if (lumHex >= 0)
            {
                col = WithLightness(col, lumHex / 100.0);
                r = col.R; g = col.G; b = col.B;
            }
            alpha = a / 255.0;
            lum = (int)Math.Round(col.GetBrightness() * 100);
        }

        private static int Hex(string s, int start) =>
            s.Length >= start + 2 && int.TryParse(s.Substring(start, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out int v) ? v : 0;

        /// <summary>The same hue and saturation at another HSL lightness.</summary>
        private static Color WithLightness(Color c, double l)
        {
            double h = c.GetHue() / 360.0, s = c.GetSaturation();
            if (s == 0) { int v = (int)Math.Round(l * 255); return Color.FromArgb(v, v, v); }
            double q = l < 0.5 ? l * (1 + s) : l + s - l * s, p = 2 * l - q;
            int Channel(double t)
            {
                t = t < 0 ? t + 1 : t > 1 ? t - 1 : t;
                double v = t < 1 / 6.0 ? p + (q - p) * 6 * t : t < 0.5 ? q : t < 2 / 3.0 ? p + (q - p) * (2 / 3.0 - t) * 6 : p;
                return (int)Math.Round(v * 255);
            }
            return Color.FromArgb(Channel(h + 1 / 3.0), Channel(h), Channel(h - 1 / 3.0));
        }
    }

    /// <summary>The kernel's functions that take the kernel as their first argument.</summary>
    public static class CLMKernel_Wrp
    {
        public static void FindColorInPalette(CLMKernel kernel, string color, out double alpha, out int r, out int g, out int b, out int lum, int flag)
            => kernel.FindColorInPalette(color, out alpha, out r, out g, out b, out lum, flag);
    }
}
