/*
 * Keeps a form's appearance settings in step with .jdf XML files kept in a configuration folder,
 * by default under the user's application data folder. The constructors create the folder tree and
 * remember the form. Save and Open show file dialogs and pass the chosen path to SaveDecorator or
 * LoadDecorator, which write or read seventeen settings as child elements of a JdFormDecorator
 * root and then raise OnSave or OnLoad. The small parsers turn each element's text back into a
 * value, using a fixed default when the text is missing or cannot be parsed. ShowDialog swaps Form
 * for the length of an editor dialog and then puts the previous form back.
 */
#region

using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;

#endregion

namespace PeldeNo
{
    public class MyFormDecorator
    {
        #region Events

        public event Save OnSave;
        public event Load OnLoad;

        #endregion

        /// <summary>
        /// Folder that holds the .jdf files; the Open and Save dialogs start here and GetFiles
        /// lists it.
        /// </summary>
        public string MyFormPath { get; private set; }

        public string MyDllPath { get; private set; }

        public string MyCSharpPath { get; private set; }

        public string MyVbPath { get; private set; }

        public MyForm Form { get; set; }

        public MyFormDecorator(MyForm form)
        {
            // Uses the current user's roaming application data folder as the base path.
            SetPaths(form, Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData));
        }

        public MyFormDecorator(MyForm form, string path)
        {
            SetPaths(form, path);
        }

        /// <summary>
        /// Creates path\ValraRo.Configurations and its Decorator, Dll, CSharp and Vb subfolders
        /// where missing, and stores each full path. InitialProperties is built from the passed
        /// form here and is read again only by RestoreProperties.
        /// </summary>
        private void SetPaths(MyForm form, string path)
        {
            try
            {
                string p = Path.Combine(path, "ValraRo.Configurations");
                var dir = new DirectoryInfo(p);
                if (!dir.Exists) dir.Create();

                MyFormPath = CreateDir(p, "Decorator");
                MyDllPath = CreateDir(p, "Dll");
                MyCSharpPath = CreateDir(p, "CSharp");
                MyVbPath = CreateDir(p, "Vb");

                InitialProperties = new MyFormProperties(form);

                Form = form;
            }
            catch
            {
                throw;
            }
        }

        /// <summary>
        /// An existing folder is reused. The returned path is absolute even when path was relative.
        /// </summary>
        private string CreateDir(string path, string name)
        {
            string p = Path.Combine(path, name);
            var dir = new DirectoryInfo(p);
            if (!dir.Exists) dir.Create();
            return dir.FullName;
        }

        private MyFormProperties InitialProperties;

        /// <summary>
        /// Passes the current Form to the properties object built in SetPaths. Form may have been
        /// replaced through its setter since construction.
        /// </summary>
        public void RestoreProperties()
        {
            InitialProperties.SetProperties(Form);
        }

        /// <summary>
        /// Starts a process whose file name is the folder path. The other Open*Folder methods
        /// differ only in which stored path they use.
        /// </summary>
        public void OpenDecoratorFolder()
        {
            try
            {
                var myProcess = new System.Diagnostics.Process {StartInfo = {FileName = MyFormPath}};
                myProcess.Start();
            }
            catch
            {
                throw;
            }
        }

        public void OpenDllFolder()
        {
            try
            {
                var myProcess = new System.Diagnostics.Process {StartInfo = {FileName = MyDllPath}};
                myProcess.Start();
            }
            catch
            {
                throw;
            }
        }

        public void OpenCsharpFolder()
        {
            try
            {
                var myProcess = new System.Diagnostics.Process {StartInfo = {FileName = MyCSharpPath}};
                myProcess.Start();
            }
            catch
            {
                throw;
            }
        }

        public void OpenVbFolder()
        {
            try
            {
                var myProcess = new System.Diagnostics.Process {StartInfo = {FileName = MyVbPath}};
                myProcess.Start();
            }
            catch
            {
                throw;
            }
        }

        /// <summary>
        /// Returns full paths of .jdf files directly in the Decorator folder; subfolders are not
        /// searched.
        /// </summary>
        public string[] GetFiles()
        {
            var dir = new DirectoryInfo(MyFormPath);
            FileInfo[] info = dir.GetFiles("*.jdf");
            return info.Select(f => f.FullName)
                       .ToArray();
        }

        /// <summary>
        /// Reads the given file into Form without showing a dialog. OnLoad is raised only when the
        /// file's root element has children.
        /// </summary>
        public void Load(string filename)
        {
            LoadDecorator(filename);
        }

        /// <summary>
        /// FileName is read before the dialog is disposed. Only an OK result loads the file, and
        /// the result is returned in every case so the caller can tell a cancel apart.
        /// </summary>
        public DialogResult Open()
        {
            DialogResult res = DialogResult.Cancel;
            string file = string.Empty;
            using (var ofd = new OpenFileDialog())
            {
                ofd.InitialDirectory = MyFormPath;
                ofd.Multiselect = false;
                ofd.CheckFileExists = true;
                ofd.CheckPathExists = true;
                ofd.DefaultExt = "jdf";
                ofd.Filter = "JdForm Decorator files (*.jdf)|*.jdf";
                ofd.FilterIndex = 1;
                ofd.ReadOnlyChecked = true;

                res = ofd.ShowDialog();

                file = ofd.FileName;
            }

            if (res == DialogResult.OK) LoadDecorator(file);

            return res;
        }

        /// <summary>
        /// Suggests the form's caption text as the file name. OverwritePrompt asks before an
        /// existing file is replaced, and only an OK result writes the file.
        /// </summary>
        public DialogResult Save()
        {
            DialogResult res = DialogResult.Cancel;
            string file = string.Empty;
            using (var sfd = new SaveFileDialog())
            {
                sfd.InitialDirectory = MyFormPath;
                sfd.CheckFileExists = false;
                sfd.CheckPathExists = true;
                sfd.OverwritePrompt = true;
                sfd.DefaultExt = "jdf";
                sfd.Filter = "JdForm Decorator files (*.jdf)|*.jdf";
                sfd.FilterIndex = 1;
                sfd.FileName = Form.Text;
                sfd.SupportMultiDottedExtensions = false;

                res = sfd.ShowDialog();

                file = sfd.FileName;
            }

            if (res == DialogResult.OK) SaveDecorator(file);

            return res;
        }

        /// <summary>
        /// Copies from Form onto form the same seventeen settings that a .jdf file stores.
        /// </summary>
        public void CopyTo(MyForm form)
        {
            form.BackColor = Form.BackColor;
            form.BackColorShadow = Form.BackColorShadow;
            form.BorderColor = Form.BorderColor;
            form.TextCaptionColor = Form.TextCaptionColor;
            form.TextCaptionColorShadow = Form.TextCaptionColorShadow;
            form.ForeColor = Form.ForeColor;
            form.BorderStyle = Form.BorderStyle;
            form.CaptionBorderRoundPercent = Form.CaptionBorderRoundPercent;
            form.ColorsDifferencePercent = Form.ColorsDifferencePercent;
            form.TextCaptionAlignment = Form.TextCaptionAlignment;
            form.TextCaptionShadow = Form.TextCaptionShadow;
            form.IsResizable = Form.IsResizable;
            form.IsMoveable = Form.IsMoveable;
            form.ShowClientBorder = Form.ShowClientBorder;
            form.ShowCaptionBorder = Form.ShowCaptionBorder;
            form.ShowTooltip = Form.ShowTooltip;
            form.TextCaptionFont = Form.TextCaptionFont;
        }

        #region Private Methods

        /// <summary>
        /// Reads each setting by element name through GetNode. A missing element yields empty text,
        /// which each parser maps to its default, such as SystemColors.Control for colors or true
        /// for the flags. Exceptions from reading the XML or from the parsers reach the caller, and
        /// settings assigned before the failure stay applied.
        /// </summary>
        private void LoadDecorator(string filename)
        {
            try
            {
                var doc = new XmlDocument();
                // With no resolver, DTDs or external entities that the file refers to are not
                // fetched.
                doc.XmlResolver = null;
                doc.Load(filename);
                XmlNode node = doc.SelectSingleNode("JdFormDecorator");

                // A missing root, or one with no children, leaves the form unchanged and raises no
                // OnLoad.
                if (node != null && node.HasChildNodes)
                {
                    Form.BackColor = S2C(GetNode(node, "BackColor"));
                    Form.BackColorShadow = S2C(GetNode(node, "BackColorShadow"));
                    Form.BorderColor = S2C(GetNode(node, "BorderColor"));
                    Form.TextCaptionColor = S2C(GetNode(node, "TextCaptionColor"));
                    Form.TextCaptionColorShadow = S2C(GetNode(node, "TextCaptionColorShadow"));
                    Form.ForeColor = S2C(GetNode(node, "ForeColor"));
                    Form.BorderStyle = B3S(GetNode(node, "BorderStyle"));
                    Form.CaptionBorderRoundPercent = P(GetNode(node, "CaptionBorderRoundPercent"));
                    Form.ColorsDifferencePercent = P(GetNode(node, "ColorsDifferencePercent"));
                    Form.TextCaptionAlignment = CA(GetNode(node, "TextCaptionAlignment"));
                    Form.TextCaptionShadow = SW(GetNode(node, "TextCaptionShadow"));
                    Form.IsResizable = B(GetNode(node, "IsResizable"));
                    Form.IsMoveable = B(GetNode(node, "IsMoveable"));
                    Form.ShowClientBorder = B(GetNode(node, "ShowClientBorder"));
                    Form.ShowCaptionBorder = B(GetNode(node, "ShowCaptionBorder"));
                    Form.ShowTooltip = B(GetNode(node, "ShowTooltip"));
                    Form.TextCaptionFont = S2F(GetNode(node, "TextCaptionFont"));

                    node = null;
                    doc = null;

                    if (OnLoad != null) OnLoad(this, new DecoratorEventArgs(filename));
                }
            }
            catch
            {
                throw;
            }
        }

        /// <summary>
        /// Writes an XML declaration and a JdFormDecorator root with one child element per setting.
        /// Element names must match the ones LoadDecorator reads, or that value falls back to its
        /// default on load. Colors go through C2S, enums are written by name, booleans as True or
        /// False, and the font through F2S.
        /// </summary>
        private void SaveDecorator(string filename)
        {
            try
            {
                var doc = new XmlDocument();
               XmlNode n= doc.CreateXmlDeclaration("1.0", "UTF-8", null);
               doc.AppendChild(n);


               var rootNode = doc.CreateElement("JdFormDecorator");
                doc.AppendChild(rootNode);

                rootNode.AppendChild(SetNode(doc, "BackColor", C2S(Form.BackColor)));
                rootNode.AppendChild(SetNode(doc, "BackColorShadow", C2S(Form.BackColorShadow)));
                rootNode.AppendChild(SetNode(doc, "BorderColor", C2S(Form.BorderColor)));
                rootNode.AppendChild(SetNode(doc, "TextCaptionColor", C2S(Form.TextCaptionColor)));
                rootNode.AppendChild(SetNode(doc, "TextCaptionColorShadow", C2S(Form.TextCaptionColorShadow)));
                rootNode.AppendChild(SetNode(doc, "ForeColor", C2S(Form.ForeColor)));
                rootNode.AppendChild(SetNode(doc, "BorderStyle", Enum.GetName(typeof (Border3DStyle), Form.BorderStyle)));
                rootNode.AppendChild(SetNode(doc, "CaptionBorderRoundPercent", Enum.GetName(typeof (Percent), Form.CaptionBorderRoundPercent)));
                rootNode.AppendChild(SetNode(doc, "ColorsDifferencePercent", Enum.GetName(typeof (Percent), Form.ColorsDifferencePercent)));
                rootNode.AppendChild(SetNode(doc, "TextCaptionAlignment", Enum.GetName(typeof (ContentAlignment), Form.TextCaptionAlignment)));
                rootNode.AppendChild(SetNode(doc, "TextCaptionShadow", Enum.GetName(typeof (Shadow), Form.TextCaptionShadow)));
                rootNode.AppendChild(SetNode(doc, "IsResizable", Form.IsResizable.ToString()));
                rootNode.AppendChild(SetNode(doc, "IsMoveable", Form.IsMoveable.ToString()));
                rootNode.AppendChild(SetNode(doc, "ShowClientBorder", Form.ShowClientBorder.ToString()));
                rootNode.AppendChild(SetNode(doc, "ShowCaptionBorder", Form.ShowCaptionBorder.ToString()));
                rootNode.AppendChild(SetNode(doc, "ShowTooltip", Form.ShowTooltip.ToString()));
                rootNode.AppendChild(SetNode(doc, "TextCaptionFont", F2S(Form.TextCaptionFont)));

                // OnSave is raised only after the file has been written.
                doc.Save(filename);

                rootNode = null;
                doc = null;

                if (OnSave != null) OnSave(this, new DecoratorEventArgs(filename));
            }
            catch
            {
                throw;
            }
        }

        /// <summary>
        /// Text that is not true or false in some casing gives true; this includes the empty text
        /// of a missing element.
        /// </summary>
        public bool B(string value)
        {
            bool res;
            if (bool.TryParse(value, out res))
                return res;
            return true;
        }

        /// <summary>
        /// SW, CA, P and B3S use Enum.TryParse, which accepts the names SaveDecorator writes and
        /// also numeric text. Any other text gives the fixed default on the last line.
        /// </summary>
        public Shadow SW(string value)
        {
            Shadow res;
            if (Enum.TryParse(value, out res))
                return res;
            return Shadow.None;
        }

        public ContentAlignment CA(string value)
        {
            ContentAlignment res;
            if (Enum.TryParse(value, out res))
                return res;
            return ContentAlignment.MiddleCenter;
        }

        public Percent P(string value)
        {
            Percent res;
            if (Enum.TryParse(value, out res))
                return res;
            return Percent.Percent0;
        }

        public Border3DStyle B3S(string value)
        {
            Border3DStyle res;
            if (Enum.TryParse(value, out res))
                return res;
            return Border3DStyle.Adjust;
        }

        /// <summary>
        /// Looks up a child of node by XPath name and returns its inner text, or an empty string
        /// when no such child exists.
        /// </summary>
        public string GetNode(XmlNode node, string name)
        {
            XmlNode res = node.SelectSingleNode(name);
            if (res == null) return string.Empty;
            return res.InnerText;
        }

        private XmlNode SetNode(XmlDocument doc, string name, string value)
        {
            XmlNode res = doc.CreateElement(name);
            XmlNode res2 = doc.CreateTextNode(value);
            res.AppendChild(res2);
            return res;
        }

        /// <summary>
        /// Produces "name; size; style". For example, Arial at 9.75 in bold italic gives "Arial;
        /// 9.75; Bold, Italic". A comma in the size becomes a dot, so the file does not depend on
        /// the current culture's decimal separator.
        /// </summary>
        private string F2S(Font f)
        {
            string style = f.Style.ToString();
            return f.Name + "; " + f.Size.ToString().Replace(",", ".") + "; " + style;
        }

        /// <summary>
        /// Reverses F2S. The text is split on ';', the dot in the size is replaced by the current
        /// culture's decimal separator before float.Parse, and a style part such as "Bold, Italic"
        /// goes to Enum.Parse, which accepts comma-separated flags. Empty text gives Arial 10
        /// Regular, and text with fewer than three parts throws.
        /// </summary>
        public Font S2F(string s)
        {
            if (string.IsNullOrEmpty(s))
                return new Font("Arial", 10, FontStyle.Regular);

            string[] res = s.Split(new[] {";"}, StringSplitOptions.None);
            res[1] = res[1].Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator);
            return new Font(res[0].Trim(), float.Parse(res[1].Trim()), (FontStyle) Enum.Parse(typeof (FontStyle), res[2].Trim()));
        }

        /// <summary>
        /// Writes alpha, red, green and blue as two upper-case hex digits each, so opaque red
        /// becomes #FFFF0000.
        /// </summary>
        private string C2S(Color c)
        {
            return "#" + c.A.ToString("X2") + c.R.ToString("X2") + c.G.ToString("X2") + c.B.ToString("X2");
        }

        /// <summary>
        /// Empty text, as from a missing element, gives SystemColors.Control. Other text is parsed
        /// by ColorTranslator.FromHtml.
        /// </summary>
        public Color S2C(string s)
        {
            if (string.IsNullOrEmpty(s)) return SystemColors.Control;
            return System.Drawing.ColorTranslator.FromHtml(s);
        }

        #endregion

        /// <summary>
        /// Runs the editor with Form set to null for its duration.
        /// </summary>
        public DialogResult ShowDialog()
        {
            return ShowDialog(null);
        }

        /// <summary>
        /// Points Form at parent while the MyFormEditor dialog is shown; the dialog receives this
        /// decorator. The previous Form is put back after the dialog is disposed, and the dialog's
        /// result is returned.
        /// </summary>
        public DialogResult ShowDialog(MyForm parent)
        {
            MyForm old = Form;
            var res = DialogResult.OK;
            using (var ed = new MyFormEditor())
            {
                Form = parent;

                ed.Decorator = this;
                ed.StartPosition = FormStartPosition.CenterScreen;

                res = ed.ShowDialog();
            }
            Form = old;
            return res;
        }
    }

    public delegate void Save(object sender, DecoratorEventArgs e);

    public delegate void Load(object sender, DecoratorEventArgs e);

    /// <summary>
    /// Carries the path of the file just saved or loaded to OnSave and OnLoad handlers.
    /// </summary>
    public class DecoratorEventArgs : EventArgs
    {
        public DecoratorEventArgs(string filename)
        {
            FileName = filename;
        }

        public string FileName { get; private set; }
    }

    /// <summary>
    /// Stored in the .jdf file by name; unrecognised text reads back as None.
    /// </summary>
    public enum Shadow : byte
    {
        None,
        Low,
        Normal,
        Hight
    }

    /// <summary>
    /// IsEqualTo reads the numeric values 0 to 10 as tenths, so Percent30 means a tolerance of 0.3.
    /// </summary>
    public enum Percent : byte
    {
        Percent0,
        Percent10,
        Percent20,
        Percent30,
        Percent40,
        Percent50,
        Percent60,
        Percent70,
        Percent80,
        Percent90,
        Percent100
    }
}
