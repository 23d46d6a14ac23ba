// Stand-in for the Infragistics.Win appearance classes (Infragistics WinForms controls): styling values kept as plain properties
// for the stand-in controls to read.
using System;
using System.Collections;
using System.Drawing;

namespace Infragistics.Win
{
    public abstract class AppearanceBase
    {
        public Color BackColor { get; set; } = Color.Empty;
        public Color BackColor2 { get; set; } = Color.Empty;
        public GradientStyle BackGradientStyle { get; set; }
        public Color BorderColor { get; set; } = Color.Empty;
        public Alpha BackColorAlpha { get; set; }
    }

    public class Appearance : AppearanceBase
    {
        private FontData fontData;

        public Appearance() { }

        public Appearance(string key) { Key = key; }

        public string Key { get; }
        public Color ForeColor { get; set; } = Color.Empty;
        public Color ForeColorDisabled { get; set; } = Color.Empty;
        public Color BackColorDisabled { get; set; } = Color.Empty;
        public Color BackColorDisabled2 { get; set; } = Color.Empty;
        public Alpha BorderAlpha { get; set; }
        public int AlphaLevel { get; set; }
        public HAlign TextHAlign { get; set; }
        public object Image { get; set; }

        public FontData FontData => fontData ?? (fontData = new FontData());

        // The font the settings describe, from the given base font; the base font when nothing is set.
        internal Font ResolveFont(Font baseFont)
        {
            if (fontData == null || baseFont == null) return baseFont;
            FontStyle style = baseFont.Style;
            if (fontData.Bold == DefaultableBoolean.True) style |= FontStyle.Bold;
            if (fontData.Bold == DefaultableBoolean.False) style &= ~FontStyle.Bold;
            string name = string.IsNullOrEmpty(fontData.Name) ? baseFont.Name : fontData.Name;
            float size = fontData.SizeInPoints > 0 ? fontData.SizeInPoints : baseFont.SizeInPoints;
            return new Font(name, size, style);
        }
    }

    public class FontData
    {
        public DefaultableBoolean Bold { get; set; }
        public float SizeInPoints { get; set; }
        public string Name { get; set; }
    }

    public class AppearancesCollection
    {
        private readonly ArrayList list = new ArrayList();

        public int Count => list.Count;

        public Appearance Add(string key)
        {
            var a = new Appearance(key);
            list.Add(a);
            return a;
        }

        public void Clear() => list.Clear();
    }
}
