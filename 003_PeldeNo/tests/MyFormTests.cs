/*
 * Checks MyForm's frame rules and JdHelper's caption geometry and resize hit codes on a 300×200
 * client with padding 7, 44, 7, 7. ClickableForm exposes OnMouseDown, so a test can click the
 * middle of a caption button without any real mouse input. Parallel test runs are off for the
 * assembly, so tests that set static members such as JdHelper.MyIcon and Table.Form run one at a
 * time.
 */
using System.Drawing;
using System.Windows.Forms;
using PeldeNo;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace PeldeNo.Tests
{
    public class MyFormTests
    {
        class ClickableForm : MyForm
        {
            public void ClickOn(Rectangle area)
            {
                // Clicks the centre of the area with the left button; for the 24×24 CloseArea at
                // (257,10) that is (269,22).
                OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, area.X + area.Width / 2, area.Y + area.Height / 2, 0));
            }
        }

        [Fact]
        public void FrameKeepsItsPaddingBorderStyleAndSizeLock()
        {
            using (var form = new MyForm())
            {
                // Both settings are overridden: the padding stays 7 at the sides and bottom and 44
                // at the top, and no system border is kept.
                form.Padding = new Padding(0);
                form.FormBorderStyle = FormBorderStyle.Sizable;
                Assert.Equal(new Padding(7, 44, 7, 7), form.Padding);
                Assert.Equal(FormBorderStyle.None, form.FormBorderStyle);

                form.IsResizable = true;
                // A resizable form gets a minimum size of 200×100.
                Assert.Equal(new Size(200, 100), form.MinimumSize);

                form.Size = new Size(300, 200);
                // Turning resizing off pins the minimum and maximum to the current size, so the
                // later 500×400 request is held at 300×200.
                form.IsResizable = false;
                form.Size = new Size(500, 400);
                Assert.Equal(new Size(300, 200), form.MinimumSize);
                Assert.Equal(new Size(300, 200), form.MaximumSize);

                form.IsResizable = true;
                // Turning resizing back on frees the maximum; Size.Empty means no limit.
                Assert.Equal(Size.Empty, form.MaximumSize);
            }
        }

        [Fact]
        public void CaptionButtonsCloseAndMaximiseOnlyWhenAllowed()
        {
            var form = new ClickableForm {Size = new Size(300, 200)};
            form.IsResizable = false;
            // With resizing off, the maximise button does nothing.
            form.ClickOn(JdHelper.ResizeArea(form.ClientRectangle, form.Padding));
            Assert.Equal(FormWindowState.Normal, form.WindowState);

            form.IsResizable = true;
            form.ClickOn(JdHelper.ResizeArea(form.ClientRectangle, form.Padding));
            Assert.Equal(FormWindowState.Maximized, form.WindowState);

            form.WindowState = FormWindowState.Normal;
            form.ClickOn(JdHelper.CloseArea(form.ClientRectangle, form.Padding));
            // Clicking close disposes even a form that was never shown.
            Assert.True(form.IsDisposed);

            var shown = new ClickableForm {Size = new Size(300, 200)};
            bool closed = false;
            shown.FormClosed += (s, e) => closed = true;
            shown.Show();
            // On a shown form, the same click also raises FormClosed.
            shown.ClickOn(JdHelper.CloseArea(shown.ClientRectangle, shown.Padding));
            Assert.True(closed);
            Assert.True(shown.IsDisposed);
        }

        [Fact]
        public void TheFramePaintsWithTheIconOnceAnIconImageIsTakenAway()
        {
            using (var form = new MyForm {Size = new Size(300, 200), BorderColor = Color.Red})
            using (var bitmap = new Bitmap(300, 200))
            {
                // Setting and then clearing IconImage must leave the frame paintable; x 3 lies in
                // the 7-pixel left border, so that pixel shows BorderColor.
                form.IconImage = new Bitmap(24, 24);
                form.IconImage = null;
                form.DrawToBitmap(bitmap, new Rectangle(0, 0, 300, 200));
                Assert.Equal(Color.Red.ToArgb(), bitmap.GetPixel(3, 100).ToArgb());
            }
        }

        [Fact]
        public void CaptionAreasLieBetweenTheIconAndTheButtons()
        {
            var client = new Rectangle(0, 0, 300, 200);
            var padding = new Padding(7, 44, 7, 7);
            // MyIcon is static and is cleared so the areas below do not depend on an icon left by
            // another test.
            JdHelper.MyIcon = null;

            // The title bar is the width less 7 on each side (286), from y 7 with height 30.
            Assert.Equal(new Rectangle(7, 7, 286, 30), JdHelper.TitleBar(client, padding));
            Assert.Equal(new Rectangle(19, 10, 24, 24), JdHelper.IconArea(client, padding));
            // Close ends at 281, 12 inside the title bar's right edge at 293; resize and minimise
            // each sit 24 further left.
            Assert.Equal(new Rectangle(257, 10, 24, 24), JdHelper.CloseArea(client, padding));
            Assert.Equal(new Rectangle(233, 10, 24, 24), JdHelper.ResizeArea(client, padding));
            Assert.Equal(new Rectangle(209, 10, 24, 24), JdHelper.MinimizeArea(client, padding));
            // The caption runs from the icon's right edge at 43 to the minimise button at 209, so
            // its width is 166.
            Assert.Equal(new Rectangle(43, 7, 166, 30), JdHelper.CaptionArea(client, padding));
            // The client area is the rectangle inside the padding: 300 − 14 = 286 wide and 200 −
            // 51 = 149 high.
            Assert.Equal(new Rectangle(7, 44, 286, 149), JdHelper.ClientArea(client, padding));
        }

        /// <summary>
        /// The expected codes match the Windows hit-test values HTLEFT 10 through HTBOTTOMRIGHT 17,
        /// with 0 away from the edges.
        /// </summary>
        [Theory]
        [InlineData(0, 100, 10)]
        [InlineData(299, 100, 11)]
        [InlineData(150, 2, 12)]
        [InlineData(2, 2, 13)]
        [InlineData(297, 2, 14)]
        [InlineData(150, 197, 15)]
        [InlineData(2, 197, 16)]
        [InlineData(297, 197, 17)]
        [InlineData(150, 100, 0)]
        public void ResizeHitCodesFollowTheEdges(int x, int y, int code)
        {
            // Points within a few pixels of an edge count as that edge; x 2 or 297 with y 2 or 197
            // are corners, and (150,100) is inside.
            Assert.Equal(code, JdHelper.IsOnResizeArea(new Point(x, y), new Rectangle(0, 0, 300, 200), new Padding(7, 44, 7, 7)));
        }
    }
}
