/*
 * Checks the colour extensions that mix, compare, lighten and darken colours, and pick black or
 * white text. It then checks Table, which derives strip and button colours from the form it holds,
 * and passes the given colour on when it holds none. Table.Form is static, so the tests clear it
 * around their use. Showing a MyForm makes that form Table.Form, as the last test checks through a
 * drawn strip and a fresh MyFormProfessionalColorTable.
 */
using System.Drawing;
using System.Windows.Forms;
using PeldeNo;
using Xunit;

namespace PeldeNo.Tests
{
    public class ColorTests
    {
        [Fact]
        public void MixWeighsAndClampsEachChannel()
        {
            // Weighing the other colour by 0.25 gives 200 × 0.75 + 100 × 0.25 = 175.
            Assert.Equal(175, Color.FromArgb(200, 0, 0).Mix(Color.FromArgb(100, 0, 0), 0.25).R);
            // A factor of 1.5 pushes channels out of range, and they are clamped: R 200 × −0.5 =
            // −100 becomes 0, B 200 × 1.5 = 300 becomes 255, and G stays 100.
            Assert.Equal(Color.FromArgb(255, 0, 100, 255), Color.FromArgb(200, 100, 0).Mix(Color.FromArgb(0, 100, 200), 1.5));
        }

        [Fact]
        public void IsEqualToAllowsALuminosityGapUnderTheTolerance()
        {
            // White is 100 and gray 50 on the luminosity scale: a gap of 0.5.
            Assert.False(Color.White.IsEqualTo(Color.Gray, Percent.Percent50));
            // The comparison is strict: the 0.5 gap passes under 60% but not at 50%, and at 0%
            // even a colour against itself fails.
            Assert.True(Color.White.IsEqualTo(Color.Gray, Percent.Percent60));
            Assert.False(Color.White.IsEqualTo(Color.White, Percent.Percent0));
        }

        [Fact]
        public void ChangeScalesLuminosityAndLiftsBlack()
        {
            // Red has lightness 50 of 100; the expected results match 75 for +0.5 (halfway to
            // white) and 25 for −0.5 (half of it).
            Assert.Equal(Color.FromArgb(255, 128, 128), Color.Red.Change(0.5));
            Assert.Equal(Color.FromArgb(128, 0, 0), Color.Red.Change(-0.5));
            // Black, with lightness 0, still comes out as mid grey.
            Assert.Equal(Color.FromArgb(128, 128, 128), Color.Black.Change(0.5));
            // Color equality also compares the known-colour name, so Change(0) must hand back the
            // very value and not a rebuilt red.
            Assert.Equal(Color.Red, Color.Red.Change(0));
        }

        [Fact]
        public void LightColoursTakeBlackTextAndDarkOnesWhite()
        {
            Assert.True(Color.White.IsLightColor());
            Assert.False(Color.Navy.IsLightColor());
            // Yellow counts as light and takes black text; navy is dark and takes white.
            Assert.Equal(Color.Black, Color.Yellow.BlackAndWhite());
            Assert.Equal(Color.White, Color.Navy.BlackAndWhite());
        }

        [Fact]
        public void TableFollowsItsFormOrPassesTheColourOn()
        {
            // Cleared first, since another test may have left a form in this shared static.
            Table.Form = null;
            Assert.Equal(Color.Red, Table.BackColorPressed(Color.Red));
            Assert.Equal(Color.Black, Table.ForeColor(Color.White));

            using (var form = new MyForm {BackColor = Color.White, BackColorShadow = Color.White, ColorsDifferencePercent = Percent.Percent10})
            {
                Table.Form = form;
                // Base and shadow alike: the border is pushed away from the light base.
                Assert.Equal(Color.FromArgb(128, 128, 128), Table.BorderColor(Color.Red));
                // The red passed in plays no part here; with a form set, both results come only
                // from the form's colours.
                Assert.Equal(Color.FromArgb(217, 217, 217), Table.BackColorPressed(Color.Red));

                form.BackColorShadow = Color.Navy;
                Assert.Equal(Color.Navy, Table.BorderColor(Color.Red));
                // Pressed matches three quarters white and a quarter navy (0,0,128): 255 × 0.75 =
                // 191 and 191 + 128 × 0.25 = 223; selected matches an eighth of navy: 223, 223,
                // 239.
                Assert.Equal(Color.FromArgb(191, 191, 223), Table.BackColorPressed(Color.Red));
                Assert.Equal(Color.FromArgb(223, 223, 239), Table.BackColorSelected(Color.Red));
                // Black even for a dark argument, so with a form set the text colour no longer
                // follows the colour passed in.
                Assert.Equal(Color.Black, Table.ForeColor(Color.Navy));
            }
            Table.Form = null;
        }

        [Fact]
        public void StripsAndButtonsTakeTheirFormsColours()
        {
            Table.Form = null;
            using (var form = new MyForm {BackColor = Color.White, BackColorShadow = Color.Navy, Size = new Size(300, 200)})
            {
                var strip = new MyFormToolStrip {Size = new Size(200, 25)};
                var button = new MyFormButton {Bounds = new Rectangle(10, 60, 80, 30)};
                form.Controls.Add(strip);
                form.Controls.Add(button);
                form.Show();

                // Drawing the strip makes it paint, after which Table.Form is expected to be this
                // form.
                using (var bitmap = new Bitmap(200, 25))
                    strip.DrawToBitmap(bitmap, new Rectangle(0, 0, 200, 25));
                Assert.Same(form, Table.Form);
                // A fresh table reads its colours through Table, so it gives the same navy-shadow
                // values as the previous test.
                var table = new MyFormProfessionalColorTable();
                Assert.Equal(Color.Navy, table.ButtonPressedBorder);
                Assert.Equal(Color.FromArgb(191, 191, 223), table.ButtonPressedGradientBegin);
                Assert.Equal(Color.FromArgb(223, 223, 239), table.MenuItemSelected);

                using (var bitmap = new Bitmap(80, 30))
                {
                    button.DrawToBitmap(bitmap, new Rectangle(0, 0, 80, 30));
                    // A gradient from the form's back colour at the top to its shadow at the bottom.
                    Color top = bitmap.GetPixel(40, 1), bottom = bitmap.GetPixel(40, 27);
                    // Loose bounds rather than exact pixels: the top is near white, and the bottom
                    // is dark with more blue than red.
                    Assert.True(top.R > 200 && bottom.R < 60 && bottom.B > bottom.R);
                }
                form.Close();
            }
        }
    }
}
