/*
 * Checks MyFormDecorator and MyFormProperties against .jdf files in a fresh temporary folder. The
 * tests cover loading a look onto a form, reading a file with defaults for what it lacks, and
 * refusing a file with the wrong root. They also cover restoring and copying a look, and showing
 * the editor over a parent. Look is a full skin in the XML shape these files use, and Jdf writes
 * any text as a named file and returns its path.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using PeldeNo;
using Xunit;

namespace PeldeNo.Tests
{
    public class DecoratorTests : IDisposable
    {
        /// <summary>
        /// Each setting differs from its default, so each assertion shows the value came from the
        /// file; colours are #AARRGGBB and the font is name; size; styles.
        /// </summary>
        const string Look = "<?xml version=\"1.0\" encoding=\"UTF-8\"?><JdFormDecorator>"
            + "<BackColor>#FF112233</BackColor><BackColorShadow>#FF445566</BackColorShadow>"
            + "<BorderColor>#FF778899</BorderColor><TextCaptionColor>#FFFFFFFF</TextCaptionColor>"
            + "<TextCaptionColorShadow>#FF000000</TextCaptionColorShadow><ForeColor>#FF010203</ForeColor>"
            + "<BorderStyle>Bump</BorderStyle><CaptionBorderRoundPercent>Percent50</CaptionBorderRoundPercent>"
            + "<ColorsDifferencePercent>Percent30</ColorsDifferencePercent><TextCaptionAlignment>TopRight</TextCaptionAlignment>"
            + "<TextCaptionShadow>Hight</TextCaptionShadow><IsResizable>False</IsResizable><IsMoveable>False</IsMoveable>"
            + "<ShowClientBorder>False</ShowClientBorder><ShowCaptionBorder>True</ShowCaptionBorder><ShowTooltip>False</ShowTooltip>"
            + "<TextCaptionFont>Arial; 12.5; Bold, Italic</TextCaptionFont></JdFormDecorator>";

        readonly string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());

        public DecoratorTests()
        {
            // Created up front because the tests write .jdf files here before any decorator is
            // built.
            Directory.CreateDirectory(folder);
        }

        public void Dispose()
        {
            Directory.Delete(folder, true);
        }

        string Jdf(string name, string text)
        {
            string file = Path.Combine(folder, name + ".jdf");
            File.WriteAllText(file, text);
            return file;
        }

        /// <summary>
        /// Colours are compared through ToArgb because Color equality also weighs the name; the
        /// font is checked only by size and style.
        /// </summary>
        static void AssertLook(Color back, Percent round, bool resizable, float fontSize, FontStyle fontStyle,
            Color actualBack, Percent actualRound, bool actualResizable, Font actualFont)
        {
            Assert.Equal(back.ToArgb(), actualBack.ToArgb());
            Assert.Equal(round, actualRound);
            Assert.Equal(resizable, actualResizable);
            Assert.Equal(fontSize, actualFont.Size);
            Assert.Equal(fontStyle, actualFont.Style);
        }

        [Fact]
        public void LoadPutsAFilesLookOnTheFormAndRaisesOnLoad()
        {
            using (var form = new MyForm())
            {
                var decorator = new MyFormDecorator(form, folder);
                string loaded = null;
                // The event's arguments carry the loaded file's path, captured so the test can
                // check the event fired for this file.
                decorator.OnLoad += (s, e) => loaded = e.FileName;
                string file = Jdf("look", Look);

                decorator.Load(file);

                Assert.Equal(file, loaded);
                AssertLook(Color.FromArgb(0x11, 0x22, 0x33), Percent.Percent50, false, 12.5f, FontStyle.Bold | FontStyle.Italic,
                    form.BackColor, form.CaptionBorderRoundPercent, form.IsResizable, form.TextCaptionFont);
                Assert.Equal(Border3DStyle.Bump, form.BorderStyle);
                Assert.Equal(ContentAlignment.TopRight, form.TextCaptionAlignment);
                Assert.Equal(Shadow.Hight, form.TextCaptionShadow);
                Assert.Equal(Color.FromArgb(1, 2, 3).ToArgb(), form.ForeColor.ToArgb());
                // Given a base folder, the decorator keeps its files under
                // ValraRo.Configurations\Decorator inside it.
                Assert.True(Directory.Exists(Path.Combine(folder, "ValraRo.Configurations", "Decorator")));
            }
        }

        [Fact]
        public void PropertiesReadAFileAndDefaultWhatItLacks()
        {
            using (var form = new MyForm())
            {
                var decorator = new MyFormDecorator(form, folder);
                var full = new MyFormProperties(Jdf("full", Look), decorator);
                AssertLook(Color.FromArgb(0x11, 0x22, 0x33), Percent.Percent50, false, 12.5f, FontStyle.Bold | FontStyle.Italic,
                    full.BackColor, full.CaptionBorderRoundPercent, full.IsResizable, full.TextCaptionFont);

                // Only BorderColor is given; every other value falls back to the defaults asserted
                // below.
                var part = new MyFormProperties(Jdf("part", "<JdFormDecorator><BorderColor>#FF00FF00</BorderColor></JdFormDecorator>"), decorator);
                // Defaults: SystemColors.Control back colour, no rounding, resizable, and a 10
                // point regular font.
                AssertLook(SystemColors.Control, Percent.Percent0, true, 10f, FontStyle.Regular,
                    part.BackColor, part.CaptionBorderRoundPercent, part.IsResizable, part.TextCaptionFont);
                Assert.Equal(Color.Lime.ToArgb(), part.BorderColor.ToArgb());
                Assert.Equal(Shadow.None, part.TextCaptionShadow);
                Assert.Equal(ContentAlignment.MiddleCenter, part.TextCaptionAlignment);
                Assert.Equal(Border3DStyle.Adjust, part.BorderStyle);
            }
        }

        [Fact]
        public void AFileWithAnotherRootIsRefused()
        {
            using (var form = new MyForm())
            {
                var decorator = new MyFormDecorator(form, folder);
                // The root is Decorator instead of JdFormDecorator.
                string file = Jdf("wrong", "<Decorator><BackColor>#FF112233</BackColor></Decorator>");
                bool loaded = false;
                decorator.OnLoad += (s, e) => loaded = true;
                // Load gives up without an exception: no event is raised, and the form keeps its
                // white back colour.
                decorator.Load(file);
                Assert.False(loaded);
                Assert.Equal(Color.White.ToArgb(), form.BackColor.ToArgb());
                // MyFormProperties on the same file throws NullReferenceException instead, and the
                // test holds it to that.
                Assert.Throws<NullReferenceException>(() => new MyFormProperties(file, decorator));
            }
        }

        [Fact]
        public void RestoreGoesBackToTheFirstLookAndCopyToPassesItOn()
        {
            using (var form = new MyForm {BackColor = Color.Khaki, IsResizable = false})
            using (var other = new MyForm())
            {
                // Built after the initializer, so the look the decorator records is Khaki and not
                // resizable; the changes below come later.
                var decorator = new MyFormDecorator(form, folder);
                form.BackColor = Color.Navy;
                form.IsMoveable = false;
                // CopyTo passes on the form's current values, both the changed ones and the ones
                // left alone.
                decorator.CopyTo(other);
                Assert.Equal(Color.Navy, other.BackColor);
                Assert.False(other.IsMoveable);
                Assert.False(other.IsResizable);

                // Restore goes back to the values held when the decorator was built, undoing both
                // later changes.
                decorator.RestoreProperties();
                Assert.Equal(Color.Khaki, form.BackColor);
                Assert.True(form.IsMoveable);
            }
        }

        [Fact]
        public void TheEditorShownOnAParentEditsThatParent()
        {
            using (var form = new MyForm())
            using (var parent = new MyForm {Text = "Parent"})
            {
                var decorator = new MyFormDecorator(form, folder);
                object edited = null;
                EventHandler idle = null;
                // ShowDialog blocks, so the dialog is driven from Application.Idle, which fires
                // once its message loop runs.
                idle = (s, e) =>
                {
                    MyFormEditor editor = Application.OpenForms.OfType<MyFormEditor>().FirstOrDefault();
                    // Idle can fire before the editor is open; the handler keeps waiting until it
                    // is.
                    if (editor == null) return;
                    // Unhooked first, so the handler acts only once and does not outlive the test.
                    Application.Idle -= idle;
                    edited = editor.Controls.OfType<PropertyGrid>().Single().SelectedObject;
                    // The OK button carries DialogResult.OK, so clicking it closes the dialog with
                    // that result.
                    editor.Controls.OfType<MyFormButton>().Single().PerformClick();
                };
                Application.Idle += idle;

                Assert.Equal(DialogResult.OK, decorator.ShowDialog(parent));
                // The grid edits the parent passed to ShowDialog, not the decorator's own form.
                Assert.Same(parent, edited);
                // Afterwards the decorator's Form is the original again, so showing the editor
                // over a parent leaves it unchanged.
                Assert.Same(form, decorator.Form);
            }
        }
    }
}
