// Stand-in for Rich.Newman.HSLColor, which no package registry serves: only the members that
// PeldeNo's ColorExtensions call, with the RGB/HSL conversion handed on to the ColorHelper package.
using System;
using System.Drawing;
using ColorHelper;

namespace Rich.Newman
{
    public class HSLColor
    {
        private readonly HSL hsl;

        public HSLColor(Color color)
        {
            hsl = ColorHelper.ColorConverter.RgbToHsl(new RGB(color.R, color.G, color.B));
        }

        /// <summary>
        /// ColorHelper's lightness runs from 0 to 100.
        /// </summary>
        public double Scale
        {
            get { return 100; }
        }

        public double Luminosity
        {
            get { return hsl.L; }
            set { hsl.L = (byte) Math.Round(value); }
        }

        public static implicit operator Color(HSLColor color)
        {
            RGB rgb = ColorHelper.ColorConverter.HslToRgb(color.hsl);
            return Color.FromArgb(rgb.R, rgb.G, rgb.B);
        }
    }
}
