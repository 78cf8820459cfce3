using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using PeldeNo;

namespace ValraRo
{
    /// <summary>
    /// The main window: the saved skins to check, and the tools that turn the checked ones into a
    /// Skins class in C# or Visual Basic, or into a compiled DLL.
    /// </summary>
    class MainForm : MyForm
    {
        /// <summary>
        /// The generated namespace and class, after which the written files are named.
        /// </summary>
        const string SkinsName = "JdFormDll.Decorator.Skins";

        const string NoSkin = "No skin is checked.";

        readonly MyFormClassesGenerator Generator;

        readonly CheckedListBox SkinList = new CheckedListBox {Dock = DockStyle.Fill, CheckOnClick = true};

        readonly CheckBox Library = new CheckBox {Text = "Library", AutoSize = true};

        readonly ToolStripStatusLabel Status = new ToolStripStatusLabel();

        internal MainForm()
        {
            Text = "ValraRo";
            Size = new System.Drawing.Size(640, 420);
            Decorator = new MyFormDecorator(this);
            Generator = new MyFormClassesGenerator(Decorator);
            Decorator.OnSave += (s, e) => Run(FillSkins);
            Decorator.OnLoad += (s, e) => Run(FillSkins);

            var tools = new MyFormToolStrip {Dock = DockStyle.Top, Height = 25};
            tools.Items.Add("Decorator", null, (s, e) => Run(() => Decorator.ShowDialog(this)));
            tools.Items.Add("C#", null, (s, e) => Run(() => Write(Decorator.MyCSharpPath, ".cs", Generator.CreateCSharpClass(CheckedSkins(), Library.Checked))));
            tools.Items.Add(new ToolStripControlHost(Library));
            tools.Items.Add("VB", null, (s, e) => Run(() => Write(Decorator.MyVbPath, ".vb", Generator.CreateVBClass(CheckedSkins()))));
            tools.Items.Add("Dll", null, (s, e) => Run(CompileDll));
            tools.Items.Add(new ToolStripSeparator());
            tools.Items.Add("Decorator folder", null, (s, e) => Run(Decorator.OpenDecoratorFolder));
            tools.Items.Add("Dll folder", null, (s, e) => Run(Decorator.OpenDllFolder));
            tools.Items.Add("C# folder", null, (s, e) => Run(Decorator.OpenCsharpFolder));
            tools.Items.Add("VB folder", null, (s, e) => Run(Decorator.OpenVbFolder));

            var status = new MyFormStatusStrip();
            status.Items.Add(Status);

            // Added in this order so the list fills what the strips leave.
            Controls.Add(SkinList);
            Controls.Add(tools);
            Controls.Add(status);
        }

        protected override void OnLoad(EventArgs e)
        {
            Run(FillSkins);
            base.OnLoad(e);
        }

        private void FillSkins()
        {
            SkinList.Items.Clear();
            SkinList.Items.AddRange(Generator.Files());
        }

        private List<string> CheckedSkins()
        {
            return SkinList.CheckedItems.Cast<string>().ToList();
        }

        private void Write(string folder, string ext, string source)
        {
            if (string.IsNullOrEmpty(source))
            {
                Status.Text = NoSkin;
                return;
            }
            string file = Path.Combine(folder, SkinsName + ext);
            File.WriteAllText(file, source);
            Status.Text = file;
        }

        private void CompileDll()
        {
            string file = Path.Combine(Decorator.MyDllPath, SkinsName + CSharpCompiler.ext);
            string name = CSharpCompiler.Compile(Generator.CreateCSharpClass(CheckedSkins(), true), file);
            Status.Text = string.IsNullOrEmpty(name) ? NoSkin : name;
        }

        /// <summary>
        /// Runs a tool's action; an exception is shown in a message box instead of ending the
        /// program.
        /// </summary>
        private void Run(Action action)
        {
            try
            {
                action();
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
    }
}
