/*
 * Derives theme colors from the static Form's two back colors and supplies the color arithmetic
 * for them. Each Table method takes a fallback color, which it returns when Form is null
 * (ForeColor first turns it black or white). Otherwise the result is computed from Form.BackColor
 * and Form.BackColorShadow, using ColorsDifferencePercent as the tolerance for treating them as
 * equal. The extension methods work on HSLColor luminosity relative to its Scale, or blend the RGB
 * channels.
 */
#region

using System;
using System.Drawing;
using Rich.Newman;

#endregion

namespace PeldeNo
{
    public static class Table
    {
        /// <summary>
        /// Shared by every caller. While it is null, every method works only from its argument.
        /// </summary>
        public static MyForm Form { get; set; }

        public static Color BackColor(Color color)
        {
            return Form == null ? color : Form.BackColor;
        }

        /// <summary>
        /// When both back colors are within tolerance, the border is BackColor darkened by half if
        /// light or lightened by half if dark. Otherwise it is BackColorShadow.
        /// </summary>
        public static Color BorderColor(Color color)
        {
            if (Form == null) return color;

            if (Form.BackColor.IsEqualTo(Form.BackColorShadow, Form.ColorsDifferencePercent))
            {
                if (Form.BackColor.IsLightColor())
                    return Form.BackColor.Change(-0.5);
                return Form.BackColor.Change(0.50);
            }
            return Form.BackColorShadow;
        }

        /// <summary>
        /// diff is the shadow's luminosity minus BackColor's, as a fraction of Scale. Close colors
        /// shift BackColor by -15% or +75%. Otherwise BackColor is mixed toward the shadow by
        /// |diff| when the shadow is lighter, or by 1-|diff| when it is darker: diff -0.4 mixes in
        /// 60% of the shadow.
        /// </summary>
        public static Color BackColorPressed(Color color)
        {
            if (Form == null) return color;

            Color result = Color.Empty;
            double diff = Form.BackColor.Diff(Form.BackColorShadow);

            if (Form.BackColor.IsEqualTo(Form.BackColorShadow, Form.ColorsDifferencePercent))
            {
                result = Form.BackColor.Change(Form.BackColor.IsLightColor() ? -0.15 : 0.75);
            }
            else
            {
                if (diff > 0)
                    result = Form.BackColor.Mix(Form.BackColorShadow, Math.Abs(diff));
                else
                    result = Form.BackColor.Mix(Form.BackColorShadow, 1 - Math.Abs(diff));
            }

            return result;
        }

        /// <summary>
        /// Same scheme as BackColorPressed with smaller steps: -10% or +50% for close colors, and
        /// half the mix weight otherwise, so diff -0.4 mixes in 30% of the shadow.
        /// </summary>
        public static Color BackColorSelected(Color color)
        {
            if (Form == null) return color;

            Color result = Color.Empty;
            double diff = Form.BackColor.Diff(Form.BackColorShadow);

            if (Form.BackColor.IsEqualTo(Form.BackColorShadow, Form.ColorsDifferencePercent))
            {
                result = Form.BackColor.Change(Form.BackColor.IsLightColor() ? -0.1 : 0.5);
            }
            else
            {
                if (diff > 0)
                    result = Form.BackColor.Mix(Form.BackColorShadow, Math.Abs(diff)/2);
                else
                    result = Form.BackColor.Mix(Form.BackColorShadow, (1 - Math.Abs(diff))/2);
            }
            return result;
        }

        /// <summary>
        /// Gives black for a light color and white for a dark one, judged from Form.BackColor when
        /// a form is set.
        /// </summary>
        public static Color ForeColor(Color color)
        {
            return Form == null ? color.BlackAndWhite() : Form.BackColor.BlackAndWhite();
        }
    }

    public static class ColorExtensions
    {
        /// <summary>
        /// Blends each channel, alpha included, linearly: percent 0 keeps c and 1 gives color, so
        /// 0.25 from red 200 toward red 0 gives 150. Results are clamped to 0..255. The casts are
        /// checked, so a value beyond the int range throws OverflowException.
        /// </summary>
        public static Color Mix(this Color c, Color color, double percent)
        {
            var a = checked((int) ((c.A*(1 - percent)) + (color.A*percent)));
            var r = checked((int) ((c.R*(1 - percent)) + (color.R*percent)));
            var g = checked((int) ((c.G*(1 - percent)) + (color.G*percent)));
            var b = checked((int) ((c.B*(1 - percent)) + (color.B*percent)));

            if (a < 0) a = 0;
            if (a > 255) a = 255;
            if (r < 0) r = 0;
            if (r > 255) r = 255;
            if (g < 0) g = 0;
            if (g > 255) g = 255;
            if (b < 0) b = 0;
            if (b > 255) b = 255;

            return Color.FromArgb(a, r, g, b);
        }
        /// <summary>
        /// Tolerance is in tenths: Percent30 gives 0.3. With Percent0 every pair compares unequal,
        /// because |diff| &lt; 0 never holds.
        /// </summary>
        public static bool IsEqualTo(this Color c, Color color, Percent tolerance)
        {
            double diff = c.Diff(color);
            double t = ((byte) tolerance)*0.1;
            return Math.Abs(diff) < t;
        }

        /// <summary>
        /// Signed luminosity of color minus that of c, divided by c's Scale. A positive result
        /// means color is lighter.
        /// </summary>
        public static double Diff(this Color c, Color color)
        {
            var hsl1 = new HSLColor(c);
            var hsl2 = new HSLColor(color);
            var diff = hsl2.Luminosity - hsl1.Luminosity;
            return diff/hsl1.Scale;
        }

        /// <summary>
        /// A positive percent scales luminosity by 1+percent and a negative one by 1-|percent|,
        /// clamped to 0..Scale: -0.5 on a luminosity of 0.8 Scale gives 0.4 Scale. Black has zero
        /// luminosity, which scaling cannot move, so it is set to |percent| of Scale instead. The
        /// HSLColor is returned through its conversion to Color.
        /// </summary>
        public static Color Change(this Color c, double percent)
        {
            if (percent == 0) return c;

            var hsl1 = new HSLColor(c);
            if (hsl1.Luminosity != 0)
            {
                if (percent > 0) percent = 1 + percent;
                else percent = 1 - Math.Abs(percent);

                double l = hsl1.Luminosity*percent;
                if (l < 0) l = 0;
                if (l > hsl1.Scale) l = hsl1.Scale;
                hsl1.Luminosity = l;
            }
            else
            {
                hsl1.Luminosity = hsl1.Scale*Math.Abs(percent);
            }

            return hsl1;
        }

        /// <summary>
        /// A color counts as light when its luminosity is at least half of Scale.
        /// </summary>
        public static bool IsLightColor(this Color c)
        {
            var hsl = new HSLColor(c);
            return hsl.Luminosity/hsl.Scale >= 0.5;
        }

        public static Color BlackAndWhite(this Color color)
        {
            return IsLightColor(color) ? Color.Black : Color.White;
        }
    }
}
