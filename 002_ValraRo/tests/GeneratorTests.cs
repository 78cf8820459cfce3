/*
 * Checks MyFormClassesGenerator and CSharpCompiler against skin files written into a fresh
 * temporary folder for each test. The constructor writes two .jdf skins into the decorator's skin
 * folder. The tests then build C# or VB source from chosen skin names, compile it, or list the
 * skins, and Dispose deletes the folder. Parallel test runs are switched off for the assembly, so
 * these tests run one after another.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using PeldeNo;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace ValraRo.Tests
{
    public class GeneratorTests : IDisposable
    {
        /// <summary>
        /// A new GUID names the folder, so each test instance gets its own.
        /// </summary>
        readonly string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());

        readonly MyForm form = new MyForm();

        readonly MyFormClassesGenerator generator;

        public GeneratorTests()
        {
            // Skin writes into Decorator.MyFormPath straight after this, so the test relies on the
            // decorator having created that folder under the temporary one.
            generator = new MyFormClassesGenerator(new MyFormDecorator(form, folder));
            // The space in Blue Sky becomes an underscore in the generated member Blue_Sky, as the
            // DLL and VB tests expect.
            Skin("Blue Sky", "#FF87CEEB", "Percent30", "False", "Verdana; 11.25; Bold, Italic");
            Skin("Night", "#FF000000", "Percent0", "True", "Arial; 10; Regular");
        }

        public void Dispose()
        {
            form.Dispose();
            // The delete is recursive, so it also removes the skins, sources and DLLs the test
            // wrote.
            Directory.Delete(folder, true);
        }

        void Skin(string name, string back, string round, string resizable, string font)
        {
            // Writes a minimal skin with only the root and four settings; the font is given as
            // name; size; styles.
            File.WriteAllText(Path.Combine(generator.Decorator.MyFormPath, name + ".jdf"),
                "<JdFormDecorator><BackColor>" + back + "</BackColor><CaptionBorderRoundPercent>" + round
                + "</CaptionBorderRoundPercent><IsResizable>" + resizable + "</IsResizable><TextCaptionFont>" + font
                + "</TextCaptionFont></JdFormDecorator>");
        }

        [Fact]
        public void TheCompiledDllAppliesASkinToAForm()
        {
            string dll = Path.Combine(generator.Decorator.MyDllPath, "JdFormDll.Decorator.Skins" + CSharpCompiler.ext);
            // The library flag is set here as in MainForm's Dll tool, and the names are passed in
            // a different order from the files.
            string source = generator.CreateCSharpClass(new List<string> {"Night", "Blue Sky"}, true);

            // Compile returns a name, which is then matched against the full name of the assembly
            // loaded from the file.
            string name = CSharpCompiler.Compile(source, dll);

            Type skins = Assembly.LoadFrom(dll).GetType("JdFormDll.Decorator.Skins");
            Assert.Equal(name, skins.Assembly.FullName);
            PropertyInfo current = skins.GetProperty("CurrentDecorator");
            // Skins is static, so its property and method are reached with a null instance; the
            // enum member is looked up by its name, Blue_Sky.
            current.SetValue(null, Enum.Parse(current.PropertyType, "Blue_Sky"));
            using (var target = new MyForm())
            {
                skins.GetMethod("SetDecorator").Invoke(null, new object[] {target});
                // Compared through ToArgb because Color equality also weighs the colour's name,
                // not only its channels; #FF87CEEB gives 0x87, 0xCE, 0xEB.
                Assert.Equal(Color.FromArgb(0x87, 0xCE, 0xEB).ToArgb(), target.BackColor.ToArgb());
                Assert.Equal(Percent.Percent30, target.CaptionBorderRoundPercent);
                Assert.False(target.IsResizable);
                Assert.Equal(FontStyle.Bold | FontStyle.Italic, target.TextCaptionFont.Style);
                Assert.Equal(11.25f, target.TextCaptionFont.Size);
            }
        }

        [Fact]
        public void TheCSharpClassWithoutTheLibraryOptionCompilesAsInternal()
        {
            string source = generator.CreateCSharpClass(new List<string> {"Night"});

            // Without the library flag the class stays internal and no assembly attributes are
            // written, yet the source still compiles.
            Assert.Contains("internal static class Skins", source);
            Assert.DoesNotContain("[assembly:", source);
            Assert.NotEmpty(CSharpCompiler.Compile(source, Path.Combine(folder, "Internal.dll")));
        }

        [Fact]
        public void TheVbModuleHoldsEachSkinsMemberAndValues()
        {
            string source = generator.CreateVBClass(new List<string> {"Blue Sky", "Night"});

            // Members are numbered in the order the names are passed: Blue Sky 0, Night 1.
            Assert.Contains("Blue_Sky = 0", source);
            Assert.Contains("Night = 1", source);
            Assert.Contains("Module Skins", source);
            Assert.Contains("Form.TextCaptionFont = TextCaptionFont", source);
            // Each property's values are listed in skin order, one per line after three tabs;
            // #FF87CEEB comes out as 255,135,206,235.
            Assert.Contains("Color.FromArgb(255,135,206,235),\r\n\t\t\tColor.FromArgb(255,0,0,0)", source);
            Assert.Contains(",11.25F,FontStyle.Bold Or FontStyle.Italic)", source);
            // IsResizable values in skin order: False for Blue Sky, True for Night.
            Assert.Contains("\t\t\tFalse,\r\n\t\t\tTrue", source);
        }

        [Fact]
        public void FilesListsOnlySkinsAndNeedsItsFolder()
        {
            File.WriteAllText(Path.Combine(generator.Decorator.MyFormPath, "notes.txt"), "");
            // Upper.JDF is listed while notes.txt is not, so the extension match ignores case;
            // names come back without the extension.
            File.WriteAllText(Path.Combine(generator.Decorator.MyFormPath, "Upper.JDF"), "");

            string[] files = generator.Files();
            // Sorted, because the order Files returns is not what is under test.
            Array.Sort(files);
            Assert.Equal(new[] {"Blue Sky", "Night", "Upper"}, files);

            Directory.Delete(generator.Decorator.MyFormPath, true);
            // Files does not recreate its folder; once the folder is gone it throws.
            Assert.Throws<DirectoryNotFoundException>(() => generator.Files());
        }

        [Fact]
        public void NoSkinsGiveNoSource()
        {
            // No names give empty source, and empty source compiles to an empty name, the case
            // MainForm reports as No skin is checked.
            Assert.Empty(generator.CreateCSharpClass(new List<string>(), true));
            Assert.Empty(generator.CreateVBClass(new List<string>()));
            Assert.Empty(CSharpCompiler.Compile(string.Empty, Path.Combine(folder, "Empty.dll")));
        }
    }
}
