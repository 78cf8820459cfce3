using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Linq;
using PeldeNo;
using System.Reflection;
using System.Drawing;
using System.Windows.Forms;

namespace ValraRo
{
    class MyFormClassesGenerator
    {
		internal MyFormDecorator Decorator { get; private set; }

		internal MyFormClassesGenerator(MyFormDecorator decorator)
		{
			Decorator = decorator;
		}

		/// <summary>
		/// Returns the skin names (file names without the ".jdf" extension, compared
		/// case-insensitively) found in the configured folder. Throws DirectoryNotFoundException if
		/// the folder does not exist.
		/// </summary>
		internal string[] Files()
		{
			try
			{
				var info = new DirectoryInfo(Decorator.MyFormPath);

				if (!info.Exists)
					throw new DirectoryNotFoundException();

				var files = info.GetFiles();

				var list = files.Where(file => Path.GetExtension(file.FullName).ToLower() == ".jdf").Select(file => Path.GetFileNameWithoutExtension(file.Name)).ToList();

				return list.ToArray();
			}
			catch
			{
				throw;
			}
		}

		/// <summary>
		/// Builds C# source for the "Skins" class from the HeaderCSharp template. Returns an empty
		/// string for an empty list. Every name must match a ".jdf" file in the folder, because
		/// each one is loaded into MyFormProperties. With reflection set, assembly attributes are
		/// added and the class is made public.
		/// </summary>
		internal string CreateCSharpClass(List<string> files, bool reflection = false)
		{
			if (files.Count == 0)
				return string.Empty;

			var header = Properties.Resources.HeaderCSharp;

			R(ref header, "<Date>", DateTime.Now.ToShortDateString());

			R(ref header, "<Time>", DateTime.Now.ToShortTimeString());

			R(ref header, "<namespace>", "JdFormDll.Decorator");

			// Without the library option both placeholders are blanked; with it "<reflection>" is
			// filled, and "<assembly>" is blanked as well.
			if (!reflection)
			{
				R(ref header, "<reflection>", string.Empty);
				R(ref header, "<assembly>", string.Empty);
			}
			else
			{
				var reflections = "using System.Reflection;\r\n";
				reflections += "using System.Runtime.InteropServices;\r\n\r\n";

				// The date is packed into the version as 1.yyyy.mmdd-style parts, e.g.
				// 1.2024.0003.0015 for a third-month fifteenth; each part stays below the 65535
				// limit for version components.
				reflections += string.Format("[assembly: AssemblyVersion(\"1.{0:0000}.{1:0000}.{2:0000}\")]\r\n", DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day);
				reflections += string.Format("[assembly: AssemblyFileVersion(\"1.{0:0000}.{1:0000}.{2:0000}\")]\r\n", DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day);

				reflections += "[assembly: AssemblyCompany(\"John Doe\")]\r\n";
				reflections += string.Format("[assembly: AssemblyCopyright(\"Copyright {0}\")]\r\n", DateTime.Now.Year);
				reflections += "[assembly: AssemblyDescription(\"MyForm Decorator Repository\")]\r\n";
				reflections += "[assembly: AssemblyTrademark(\"(C) John Doe\")]\r\n";
				reflections += "[assembly: ComVisible(false)]\r\n";

				R(ref header, "<reflection>", reflections);
				R(ref header, "<assembly>", string.Empty);
			}

			var join = string.Empty;
			var files2 = string.Empty;

			var counter = 0;

			var properties = new List<MyFormProperties>();

			foreach (var file in files)
			{
				var path = System.IO.Path.Combine(Decorator.MyFormPath, file.Trim() + ".jdf");

				properties.Add(new MyFormProperties(path, Decorator));

				// Spaces become underscores so a file name can serve as an identifier; other
				// characters that are not legal in an identifier pass through unchanged, and two
				// names that differ only by space versus underscore yield duplicate members.
				files2 += join + "\t\t" + file.Trim().Replace(" ", "_").Trim() + string.Format(" = {0}", counter++);

				// Separator is set only after the first entry, so the list has no leading comma.
				join = ",\r\n";
			}

			R(ref header, "<files>", files2);

			R(ref header, "<class>", "Skins");

			// One assignment per property, in a fixed order; the last one takes no trailing line
			// break so the template controls the spacing after it.
			var properties2 = new StringBuilder();

			properties2.Append(CreateProperty("BackColor"));
			properties2.Append(CreateProperty("BackColorShadow"));
			properties2.Append(CreateProperty("BorderColor"));
			properties2.Append(CreateProperty("TextCaptionColor"));
			properties2.Append(CreateProperty("TextCaptionColorShadow"));
			properties2.Append(CreateProperty("ForeColor"));
			properties2.Append(CreateProperty("BorderStyle"));
			properties2.Append(CreateProperty("CaptionBorderRoundPercent"));
			properties2.Append(CreateProperty("ColorsDifferencePercent"));
			properties2.Append(CreateProperty("TextCaptionAlignment"));
			properties2.Append(CreateProperty("TextCaptionShadow"));
			properties2.Append(CreateProperty("IsResizable"));
			properties2.Append(CreateProperty("IsMoveable"));
			properties2.Append(CreateProperty("ShowClientBorder"));
			properties2.Append(CreateProperty("ShowCaptionBorder"));
			properties2.Append(CreateProperty("ShowTooltip"));
			properties2.Append(CreateProperty("TextCaptionFont", false));

			R(ref header, "<property>", properties2.ToString());

			// Each block below declares one array per property, with one entry per skin in the
			// same order as the enum.
			var body = new StringBuilder();

			var colors = properties.Select(p => p.BackColor).ToList();

			body.Append(CreateColors("Color", "BackColor", colors));

			colors = properties.Select(p => p.BackColorShadow).ToList();

			body.Append(CreateColors("Color", "BackColorShadow", colors));

			colors = properties.Select(p => p.BorderColor).ToList();

			body.Append(CreateColors("Color", "BorderColor", colors));

			colors = properties.Select(p => p.TextCaptionColor).ToList();

			body.Append(CreateColors("Color", "TextCaptionColor", colors));

			colors = properties.Select(p => p.TextCaptionColorShadow).ToList();

			body.Append(CreateColors("Color", "TextCaptionColorShadow", colors));

			colors = properties.Select(p => p.ForeColor).ToList();

			body.Append(CreateColors("Color", "ForeColor", colors));

			var borders = properties.Select(p => p.BorderStyle).ToList();

			body.Append(CreateBorder("Border3DStyle", "BorderStyle", borders));

			var percents = properties.Select(p => p.CaptionBorderRoundPercent).ToList();

			body.Append(CreatePercent("Percent", "CaptionBorderRoundPercent", percents));

			percents = properties.Select(p => p.ColorsDifferencePercent).ToList();

			body.Append(CreatePercent("Percent", "ColorsDifferencePercent", percents));

			var alignments = properties.Select(p => p.TextCaptionAlignment).ToList();

			body.Append(CreateAlignment("ContentAlignment", "TextCaptionAlignment", alignments));

			var shadows = properties.Select(p => p.TextCaptionShadow).ToList();

			body.Append(CreateShadow("Shadow", "TextCaptionShadow", shadows));

			var bools = properties.Select(p => p.IsResizable).ToList();

			body.Append(Createbool("bool", "IsResizable", bools));

			bools = properties.Select(p => p.IsMoveable).ToList();

			body.Append(Createbool("bool", "IsMoveable", bools));

			bools = properties.Select(p => p.ShowClientBorder).ToList();

			body.Append(Createbool("bool", "ShowClientBorder", bools));

			bools = properties.Select(p => p.ShowCaptionBorder).ToList();

			body.Append(Createbool("bool", "ShowCaptionBorder", bools));

			bools = properties.Select(p => p.ShowTooltip).ToList();

			body.Append(Createbool("bool", "ShowTooltip", bools));

			var fonts = properties.Select(p => p.TextCaptionFont).ToList();

			body.Append(CreateFont("Font", "TextCaptionFont", fonts));

			R(ref header, "<body>", body.ToString());

			// Done last because the header and the inserted body both contain the placeholder; a
			// public class is only generated along with the library attributes.
			if (!reflection)
				R(ref header, "<access>", "internal");
			else
				R(ref header, "<access>", "public");

			return header;
		}

		/// <summary>
		/// VB counterpart of CreateCSharpClass, built from the HeaderVB template. Enum members are
		/// separated by line breaks only, because VB enums take no commas, and no assembly
		/// attributes are offered.
		/// </summary>
		internal string CreateVBClass(List<string> files)
		{
			if (files.Count == 0)
				return string.Empty;

			var header = Properties.Resources.HeaderVB;

			R(ref header, "<Date>", DateTime.Now.ToShortDateString());

			R(ref header, "<Time>", DateTime.Now.ToShortTimeString());

			R(ref header, "<namespace>", "JdFormDll.Decorator");

			var join = string.Empty;
			var files2 = string.Empty;

			var counter = 0;

			var properties = new List<MyFormProperties>();

			foreach (var file in files)
			{
				var path = System.IO.Path.Combine(Decorator.MyFormPath, file.Trim() + ".jdf");

				properties.Add(new MyFormProperties(path, Decorator));

				files2 += join + "\t\t" + file.Trim().Replace(" ", "_").Trim() + string.Format(" = {0}", counter++);

				join = "\r\n";
			}

			R(ref header, "<files>", files2);

			R(ref header, "<class>", "Skins");

			var properties2 = new StringBuilder();

			properties2.Append(CreateProperty("BackColor", true, true));
			properties2.Append(CreateProperty("BackColorShadow", true, true));
			properties2.Append(CreateProperty("BorderColor", true, true));
			properties2.Append(CreateProperty("TextCaptionColor", true, true));
			properties2.Append(CreateProperty("TextCaptionColorShadow", true, true));
			properties2.Append(CreateProperty("ForeColor", true, true));
			properties2.Append(CreateProperty("BorderStyle", true, true));
			properties2.Append(CreateProperty("CaptionBorderRoundPercent", true, true));
			properties2.Append(CreateProperty("ColorsDifferencePercent", true, true));
			properties2.Append(CreateProperty("TextCaptionAlignment", true, true));
			properties2.Append(CreateProperty("TextCaptionShadow", true, true));
			properties2.Append(CreateProperty("IsResizable", true, true));
			properties2.Append(CreateProperty("IsMoveable", true, true));
			properties2.Append(CreateProperty("ShowClientBorder", true, true));
			properties2.Append(CreateProperty("ShowCaptionBorder", true, true));
			properties2.Append(CreateProperty("ShowTooltip", true, true));
			properties2.Append(CreateProperty("TextCaptionFont", false, true));

			R(ref header, "<property>", properties2.ToString());

			var body = new StringBuilder();

			var colors = properties.Select(p => p.BackColor).ToList();

			body.Append(CreateColors("Color", "BackColor", colors, true));

			colors = properties.Select(p => p.BackColorShadow).ToList();

			body.Append(CreateColors("Color", "BackColorShadow", colors, true));

			colors = properties.Select(p => p.BorderColor).ToList();

			body.Append(CreateColors("Color", "BorderColor", colors, true));

			colors = properties.Select(p => p.TextCaptionColor).ToList();

			body.Append(CreateColors("Color", "TextCaptionColor", colors, true));

			colors = properties.Select(p => p.TextCaptionColorShadow).ToList();

			body.Append(CreateColors("Color", "TextCaptionColorShadow", colors, true));

			colors = properties.Select(p => p.ForeColor).ToList();

			body.Append(CreateColors("Color", "ForeColor", colors, true));

			var borders = properties.Select(p => p.BorderStyle).ToList();

			body.Append(CreateBorder("Border3DStyle", "BorderStyle", borders, true));

			var percents = properties.Select(p => p.CaptionBorderRoundPercent).ToList();

			body.Append(CreatePercent("Percent", "CaptionBorderRoundPercent", percents, true));

			percents = properties.Select(p => p.ColorsDifferencePercent).ToList();

			body.Append(CreatePercent("Percent", "ColorsDifferencePercent", percents, true));

			var alignments = properties.Select(p => p.TextCaptionAlignment).ToList();

			body.Append(CreateAlignment("ContentAlignment", "TextCaptionAlignment", alignments, true));

			var shadows = properties.Select(p => p.TextCaptionShadow).ToList();

			body.Append(CreateShadow("Shadow", "TextCaptionShadow", shadows, true));

			var bools = properties.Select(p => p.IsResizable).ToList();

			body.Append(Createbool("Boolean", "IsResizable", bools, true));

			bools = properties.Select(p => p.IsMoveable).ToList();

			body.Append(Createbool("Boolean", "IsMoveable", bools, true));

			bools = properties.Select(p => p.ShowClientBorder).ToList();

			body.Append(Createbool("Boolean", "ShowClientBorder", bools, true));

			bools = properties.Select(p => p.ShowCaptionBorder).ToList();

			body.Append(Createbool("Boolean", "ShowCaptionBorder", bools, true));

			bools = properties.Select(p => p.ShowTooltip).ToList();

			body.Append(Createbool("Boolean", "ShowTooltip", bools, true));

			var fonts = properties.Select(p => p.TextCaptionFont).ToList();

			body.Append(CreateFont("Font", "TextCaptionFont", fonts, true));

			R(ref header, "<body>", body.ToString());

			return header;
		}

		/// <summary>
		/// Emits one "Form.X = X" line; the semicolon is dropped for VB, and rn controls the
		/// trailing CRLF.
		/// </summary>
		private string CreateProperty(string name, bool rn = true, bool isvb = false)
		{
			var value = "\t\t\tForm.<name> = <name>;";

			if (isvb)
				value = "\t\t\tForm.<name> = <name>";

			if (rn)
				value += "\r\n";

			return value.Replace("<name>", name);
		}

		/// <summary>
		/// Fills the body template with one Font constructor expression per skin, keeping the font
		/// name, size and style.
		/// </summary>
		private string CreateFont(string type, string property, List<Font> fonts, bool isvb = false)
		{
			var list = string.Empty;

			var join = string.Empty;

			var body = Properties.Resources.BodyCSharp;

			var value = "\t\t\tnew Font(\"{0}\",{1}f,{2})";

			if (isvb)
			{
				body = Properties.Resources.BodyVB;
				value = "\t\t\tNew Font(\"{0}\",{1}F,{2})";
			}

			R(ref body, "<type>", type);
			R(ref body, "<property>", property);


			foreach (var font in fonts)
			{
				// FontStyle's ToString gives a comma-separated list for combined flags, e.g.
				// "Bold, Italic", which is split and rebuilt as "FontStyle.Bold |
				// FontStyle.Italic" (" Or " in VB). A regular font yields "FontStyle.Regular".
				var styles = font.Style.ToString().Split(new[] { "," }, StringSplitOptions.None);

				var join2 = string.Empty;
				var styles2 = string.Empty;
				
				foreach(var style in styles)
				{
					styles2 += join2 + string.Format("FontStyle.{0}",style.Trim());					
					join2 = " | ";
					if (isvb)
						join2 = " Or ";
				}

				// The size is written with a dot even under a culture that uses a comma decimal
				// separator, so 8,25 becomes "8.25f" and stays a valid literal.
				list += join + string.Format(value, font.Name, font.Size.ToString().Replace(",", "."), styles2);
				join = ",\r\n";
			}

			R(ref body, "<values>", list);

			return body;
		}

		private string Createbool(string type, string property, List<bool> bools, bool isvb = false)
		{
			var list = string.Empty;

			var join = string.Empty;

			var body = Properties.Resources.BodyCSharp;

			var value = "\t\t\t{0}";

			if (isvb)
			{
				body = Properties.Resources.BodyVB;
				value = "\t\t\t{0}";
			}

			R(ref body, "<type>", type);
			R(ref body, "<property>", property);


			foreach (var bool2 in bools)
			{
				var bool3 = bool2.ToString();

				// bool.ToString gives "True"/"False"; C# needs lower case, while VB accepts the
				// capitalised form as is.
				if (!isvb)
				{ 
					bool3 = bool3.ToLower();
				}
			
				list += join + string.Format(value, bool3);
				join = ",\r\n";
			}

			R(ref body, "<values>", list);

			return body;
		}

		/// <summary>
		/// Writes the enum member name through its ToString, which only forms a valid member
		/// reference when the value is a single named member.
		/// </summary>
		private string CreateShadow(string type, string property, List<Shadow> shadows, bool isvb = false)
		{
			var list = string.Empty;

			var join = string.Empty;

			var body = Properties.Resources.BodyCSharp;

			if (isvb)
				body = Properties.Resources.BodyVB;

			R(ref body, "<type>", type);
			R(ref body, "<property>", property);

			var value = "\t\t\tShadow.{0}";

			if (isvb)
				value = "\t\t\tShadow.{0}";

			foreach (var shadow in shadows)
			{
				list += join + string.Format(value, shadow);
				join = ",\r\n";
			}

			R(ref body, "<values>", list);

			return body;
		}

		private string CreateAlignment(string type, string property, List<ContentAlignment> alignments, bool isvb = false)
		{
			var list = string.Empty;

			var join = string.Empty;

			var body = Properties.Resources.BodyCSharp;

			if (isvb)
				body = Properties.Resources.BodyVB;

			R(ref body, "<type>", type);
			R(ref body, "<property>", property);

			var value = "\t\t\tContentAlignment.{0}";

			if (isvb)
				value = "\t\t\tContentAlignment.{0}";

			foreach (var alignment in alignments)
			{
				list += join + string.Format(value, alignment);
				join = ",\r\n";
			}

			R(ref body, "<values>", list);

			return body;
		}

		/// <summary>
		/// Writes the enum member name through its ToString, as with Shadow.
		/// </summary>
		private string CreatePercent(string type, string property, List<Percent> borders, bool isvb = false)
		{
			var list = string.Empty;

			var join = string.Empty;

			var body = Properties.Resources.BodyCSharp;

			var value = "\t\t\tPercent.{0}";
			
			if (isvb)
			{
				body = Properties.Resources.BodyVB;
				value = "\t\t\tPercent.{0}";
			}

			R(ref body, "<type>", type);
			R(ref body, "<property>", property);

			foreach (var border in borders)
			{
				list += join + string.Format(value, border);
				join = ",\r\n";
			}

			R(ref body, "<values>", list);

			return body;
		}

		private string CreateBorder(string type, string property, List<Border3DStyle> borders, bool isvb = false)
		{
			var list = string.Empty;

			var join = string.Empty;

			var body = Properties.Resources.BodyCSharp;

			var value = "\t\t\tBorder3DStyle.{0}";

			if (isvb)
			{
				body = Properties.Resources.BodyVB;
				value = "\t\t\tBorder3DStyle.{0}";
			}

			R(ref body, "<type>", type);
			R(ref body, "<property>", property);

			foreach (var border in borders)
			{
				list += join + string.Format(value, border);
				join = ",\r\n";
			}

			R(ref body, "<values>", list);

			return body;
		}

		private string CreateColors(string type, string property, List<Color> colors, bool isvb = false)
		{
			var list = string.Empty;

			var join = string.Empty;

			var body = Properties.Resources.BodyCSharp;

			var value = "\t\t\tColor.FromArgb({0},{1},{2},{3})";
			
			if (isvb)
			{
				body = Properties.Resources.BodyVB;
				value = "\t\t\tColor.FromArgb({0},{1},{2},{3})";
			}

			R(ref body, "<type>", type);
			R(ref body, "<property>", property);

			foreach (var color in colors)
			{
				// Colors are always emitted as explicit ARGB components, so named and system
				// colors lose their name and become fixed values, e.g.
				// Color.FromArgb(255,240,240,240).
				list += join + string.Format(value, color.A, color.R, color.G, color.B);
				join = ",\r\n";
			}

			R(ref body, "<values>", list);

			return body;
		}

		/// <summary>
		/// Replaces every occurrence of the placeholder, not just the first one.
		/// </summary>
		private void R(ref string str, string from, string to)
		{
			str = str.Replace(from, to);
		}
    }
}
