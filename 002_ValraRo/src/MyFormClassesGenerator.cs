/*
 * Generates one source file, in C# or VB, from the ".jdf" skin files in the decorator's folder.
 * Files lists the skin names. The two Create*Class methods load a MyFormProperties for each chosen
 * name and fill the placeholders of a header resource: an enum of the names, a block of property
 * assignments, and one array per property. The Create* helpers build each array from a body
 * resource, so element i of every array belongs to enum member i. All text replacement goes
 * through Replace, which swaps every occurrence of a placeholder.
 */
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
    /// <summary>
    /// Builds the generated source as strings; it only reads skin files and resources and never
    /// writes output itself.
    /// </summary>
    class MyFormClassesGenerator
    {
		/// <summary>
		/// Supplies MyFormPath, the folder searched for skin files, and is passed to every
		/// MyFormProperties it loads.
		/// </summary>
		internal MyFormDecorator Decorator { get; private set; }

		internal MyFormClassesGenerator(MyFormDecorator decorator)
		{
			Decorator = decorator;
		}

		/// <summary>
		/// Returns the names of the top-level files whose extension, compared in lower case, is
		/// ".jdf", without that extension; "Blue Sky.JDF" yields "Blue Sky".
		/// </summary>
		internal string[] Files()
		{
			try
			{
				var info = new DirectoryInfo(Decorator.MyFormPath);

				// A missing folder surfaces as DirectoryNotFoundException to the caller instead of
				// an empty array.
				if (!info.Exists)
					throw new DirectoryNotFoundException();

				var files = info.GetFiles();

				return files.Where(file => Path.GetExtension(file.FullName).ToLower() == ".jdf").Select(file => Path.GetFileNameWithoutExtension(file.Name)).ToArray();
			}
			catch
			{
				throw;
			}
		}

		/// <summary>
		/// Returns the complete C# source for the given skin names, or an empty string when the
		/// list is empty; reflection adds assembly attributes and makes the generated types public.
		/// </summary>
		internal string CreateCSharpClass(List<string> files, bool reflection = false)
		{
			if (files.Count == 0)
				return string.Empty;

			var header = Properties.Resources.HeaderCSharp;

			// Stamps the header with the local date and time in the current culture's short
			// formats.
			Replace(ref header, "<Date>", DateTime.Now.ToShortDateString());

			Replace(ref header, "<Time>", DateTime.Now.ToShortTimeString());

			Replace(ref header, "<namespace>", "JdFormDll.Decorator");

			// Without the library option both placeholders are blanked; with it "<reflection>" is
			// filled, and "<assembly>" is blanked as well.
			if (!reflection)
			{
				Replace(ref header, "<reflection>", string.Empty);
				Replace(ref header, "<assembly>", string.Empty);
			}
			else
			{
				// Each line ends in "\r\n" so the using directives and attributes stay on separate
				// lines.
				var reflections = "using System.Reflection;\r\n";
				reflections += "using System.Runtime.InteropServices;\r\n\r\n";

				// Year, month and day are padded to four digits, so month 3 and day 7 give "0003"
				// and "0007" in the version string.
				reflections += string.Format("[assembly: AssemblyVersion(\"1.{0:0000}.{1:0000}.{2:0000}\")]\r\n", DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day);
				reflections += string.Format("[assembly: AssemblyFileVersion(\"1.{0:0000}.{1:0000}.{2:0000}\")]\r\n", DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day);

				reflections += "[assembly: AssemblyCompany(\"John Doe\")]\r\n";
				reflections += string.Format("[assembly: AssemblyCopyright(\"Copyright {0}\")]\r\n", DateTime.Now.Year);
				reflections += "[assembly: AssemblyDescription(\"MyForm Decorator Repository\")]\r\n";
				reflections += "[assembly: AssemblyTrademark(\"(C) John Doe\")]\r\n";
				reflections += "[assembly: ComVisible(false)]\r\n";

				Replace(ref header, "<reflection>", reflections);
				Replace(ref header, "<assembly>", string.Empty);
			}

			var join = string.Empty;
			var members = string.Empty;

			var counter = 0;

			var properties = new List<MyFormProperties>();

			// Order matters: the enum values here and every array built below follow this list's
			// order, so enum value i indexes element i of each array.
			foreach (var file in files)
			{
				// The path uses the trimmed name with a lowercase ".jdf" appended, so names as
				// returned by Files map back to their files.
				var path = Path.Combine(Decorator.MyFormPath, file.Trim() + ".jdf");

				properties.Add(new MyFormProperties(path, Decorator));

				// Spaces become underscores so the name is a valid identifier; " Blue Sky " with
				// counter 0 becomes "Blue_Sky = 0".
				members += join + "\t\t" + file.Trim().Replace(" ", "_").Trim() + string.Format(" = {0}", counter++);

				// The separator is set after the first member, so no comma precedes the first
				// entry or follows the last.
				join = ",\r\n";
			}

			Replace(ref header, "<files>", members);

			Replace(ref header, "<class>", "Skins");

			var assignments = new StringBuilder();

			// Each call yields one "Form.X = X;" line, in the same order as the arrays appended to
			// the body below.
			assignments.Append(CreateProperty("BackColor"));
			assignments.Append(CreateProperty("BackColorShadow"));
			assignments.Append(CreateProperty("BorderColor"));
			assignments.Append(CreateProperty("TextCaptionColor"));
			assignments.Append(CreateProperty("TextCaptionColorShadow"));
			assignments.Append(CreateProperty("ForeColor"));
			assignments.Append(CreateProperty("BorderStyle"));
			assignments.Append(CreateProperty("CaptionBorderRoundPercent"));
			assignments.Append(CreateProperty("ColorsDifferencePercent"));
			assignments.Append(CreateProperty("TextCaptionAlignment"));
			assignments.Append(CreateProperty("TextCaptionShadow"));
			assignments.Append(CreateProperty("IsResizable"));
			assignments.Append(CreateProperty("IsMoveable"));
			assignments.Append(CreateProperty("ShowClientBorder"));
			assignments.Append(CreateProperty("ShowCaptionBorder"));
			assignments.Append(CreateProperty("ShowTooltip"));
			// The last assignment gets no trailing line break, leaving the template's own layout
			// after the placeholder.
			assignments.Append(CreateProperty("TextCaptionFont", false));

			Replace(ref header, "<property>", assignments.ToString());

			var body = new StringBuilder();

			// Each property is gathered across all loaded skins into one list, which becomes one
			// array in the generated body.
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

			body.Append(CreateBool("bool", "IsResizable", bools));

			bools = properties.Select(p => p.IsMoveable).ToList();

			body.Append(CreateBool("bool", "IsMoveable", bools));

			bools = properties.Select(p => p.ShowClientBorder).ToList();

			body.Append(CreateBool("bool", "ShowClientBorder", bools));

			bools = properties.Select(p => p.ShowCaptionBorder).ToList();

			body.Append(CreateBool("bool", "ShowCaptionBorder", bools));

			bools = properties.Select(p => p.ShowTooltip).ToList();

			body.Append(CreateBool("bool", "ShowTooltip", bools));

			var fonts = properties.Select(p => p.TextCaptionFont).ToList();

			body.Append(CreateFont("Font", "TextCaptionFont", fonts));

			Replace(ref header, "<body>", body.ToString());

			// The generated class is internal in a plain source file and public when assembly
			// attributes are included.
			if (!reflection)
				Replace(ref header, "<access>", "internal");
			else
				Replace(ref header, "<access>", "public");

			return header;
		}

		/// <summary>
		/// Builds the VB counterpart of the C# output with no assembly-attribute option; an empty
		/// list again returns an empty string.
		/// </summary>
		internal string CreateVBClass(List<string> files)
		{
			if (files.Count == 0)
				return string.Empty;

			var header = Properties.Resources.HeaderVB;

			Replace(ref header, "<Date>", DateTime.Now.ToShortDateString());

			Replace(ref header, "<Time>", DateTime.Now.ToShortTimeString());

			Replace(ref header, "<namespace>", "JdFormDll.Decorator");

			var join = string.Empty;
			var members = string.Empty;

			var counter = 0;

			var properties = new List<MyFormProperties>();

			foreach (var file in files)
			{
				var path = Path.Combine(Decorator.MyFormPath, file.Trim() + ".jdf");

				properties.Add(new MyFormProperties(path, Decorator));

				members += join + "\t\t" + file.Trim().Replace(" ", "_").Trim() + string.Format(" = {0}", counter++);

				// Enum members are separated by line breaks alone, without the commas used in the
				// C# output.
				join = "\r\n";
			}

			Replace(ref header, "<files>", members);

			Replace(ref header, "<class>", "Skins");

			var assignments = new StringBuilder();

			// The third argument drops the statement semicolon, which VB does not use.
			assignments.Append(CreateProperty("BackColor", true, true));
			assignments.Append(CreateProperty("BackColorShadow", true, true));
			assignments.Append(CreateProperty("BorderColor", true, true));
			assignments.Append(CreateProperty("TextCaptionColor", true, true));
			assignments.Append(CreateProperty("TextCaptionColorShadow", true, true));
			assignments.Append(CreateProperty("ForeColor", true, true));
			assignments.Append(CreateProperty("BorderStyle", true, true));
			assignments.Append(CreateProperty("CaptionBorderRoundPercent", true, true));
			assignments.Append(CreateProperty("ColorsDifferencePercent", true, true));
			assignments.Append(CreateProperty("TextCaptionAlignment", true, true));
			assignments.Append(CreateProperty("TextCaptionShadow", true, true));
			assignments.Append(CreateProperty("IsResizable", true, true));
			assignments.Append(CreateProperty("IsMoveable", true, true));
			assignments.Append(CreateProperty("ShowClientBorder", true, true));
			assignments.Append(CreateProperty("ShowCaptionBorder", true, true));
			assignments.Append(CreateProperty("ShowTooltip", true, true));
			assignments.Append(CreateProperty("TextCaptionFont", false, true));

			Replace(ref header, "<property>", assignments.ToString());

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

			// "Boolean" is the type name written for VB, where the C# output uses "bool".
			body.Append(CreateBool("Boolean", "IsResizable", bools, true));

			bools = properties.Select(p => p.IsMoveable).ToList();

			body.Append(CreateBool("Boolean", "IsMoveable", bools, true));

			bools = properties.Select(p => p.ShowClientBorder).ToList();

			body.Append(CreateBool("Boolean", "ShowClientBorder", bools, true));

			bools = properties.Select(p => p.ShowCaptionBorder).ToList();

			body.Append(CreateBool("Boolean", "ShowCaptionBorder", bools, true));

			bools = properties.Select(p => p.ShowTooltip).ToList();

			body.Append(CreateBool("Boolean", "ShowTooltip", bools, true));

			var fonts = properties.Select(p => p.TextCaptionFont).ToList();

			body.Append(CreateFont("Font", "TextCaptionFont", fonts, true));

			Replace(ref header, "<body>", body.ToString());

			return header;
		}

		/// <summary>
		/// Builds one indented assignment of a same-named property onto Form; "BackColor" gives
		/// "Form.BackColor = BackColor;" with a trailing "\r\n" when rn is true.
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
		/// Emits a Font array, one constructor call per skin, each with name, size and style flags.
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

			Replace(ref body, "<type>", type);
			Replace(ref body, "<property>", property);


			foreach (var font in fonts)
			{
				// FontStyle is a flags enum whose ToString joins set flags with ", ", so "Bold,
				// Italic" splits into two names, and a style with no flags gives the single
				// "Regular".
				var styles = font.Style.ToString().Split(new[] { "," }, StringSplitOptions.None);

				var flagJoin = string.Empty;
				var flags = string.Empty;
				
				foreach(var style in styles)
				{
					flags += flagJoin + string.Format("FontStyle.{0}",style.Trim());					
					flagJoin = " | ";
					// Flags are combined with " | " in C# and " Or " in VB, giving "FontStyle.Bold
					// | FontStyle.Italic".
					if (isvb)
						flagJoin = " Or ";
				}

				// Size is formatted in the current culture, so a comma decimal separator is turned
				// into a dot to keep a valid literal; 9,75 becomes "9.75f" in C#, "9.75F" in VB.
				list += join + string.Format(value, font.Name, font.Size.ToString().Replace(",", "."), flags);
				join = ",\r\n";
			}

			Replace(ref body, "<values>", list);

			return body;
		}

		/// <summary>
		/// Emits a bool array, one value per skin, in the same order as the enum.
		/// </summary>
		private string CreateBool(string type, string property, List<bool> bools, bool isvb = false)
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

			Replace(ref body, "<type>", type);
			Replace(ref body, "<property>", property);


			foreach (var flag in bools)
			{
				var text = flag.ToString();

				// Boolean.ToString gives "True" or "False", valid in VB; C# needs the lowercase
				// keywords.
				if (!isvb)
				{ 
					text = text.ToLower();
				}
			
				list += join + string.Format(value, text);
				join = ",\r\n";
			}

			Replace(ref body, "<values>", list);

			return body;
		}

		/// <summary>
		/// Emits a Shadow array by writing each value's enum name after "Shadow."; the same
		/// template serves both languages.
		/// </summary>
		private string CreateShadow(string type, string property, List<Shadow> shadows, bool isvb = false)
		{
			var list = string.Empty;

			var join = string.Empty;

			var body = Properties.Resources.BodyCSharp;

			if (isvb)
				body = Properties.Resources.BodyVB;

			Replace(ref body, "<type>", type);
			Replace(ref body, "<property>", property);

			var value = "\t\t\tShadow.{0}";

			if (isvb)
				value = "\t\t\tShadow.{0}";

			foreach (var shadow in shadows)
			{
				list += join + string.Format(value, shadow);
				join = ",\r\n";
			}

			Replace(ref body, "<values>", list);

			return body;
		}

		/// <summary>
		/// Emits a ContentAlignment array from enum names, such as "ContentAlignment.MiddleLeft".
		/// </summary>
		private string CreateAlignment(string type, string property, List<ContentAlignment> alignments, bool isvb = false)
		{
			var list = string.Empty;

			var join = string.Empty;

			var body = Properties.Resources.BodyCSharp;

			if (isvb)
				body = Properties.Resources.BodyVB;

			Replace(ref body, "<type>", type);
			Replace(ref body, "<property>", property);

			var value = "\t\t\tContentAlignment.{0}";

			if (isvb)
				value = "\t\t\tContentAlignment.{0}";

			foreach (var alignment in alignments)
			{
				list += join + string.Format(value, alignment);
				join = ",\r\n";
			}

			Replace(ref body, "<values>", list);

			return body;
		}

		/// <summary>
		/// Emits a Percent array, one qualified enum name per skin.
		/// </summary>
		private string CreatePercent(string type, string property, List<Percent> percents, bool isvb = false)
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

			Replace(ref body, "<type>", type);
			Replace(ref body, "<property>", property);

			foreach (var percent in percents)
			{
				list += join + string.Format(value, percent);
				join = ",\r\n";
			}

			Replace(ref body, "<values>", list);

			return body;
		}

		/// <summary>
		/// Emits a Border3DStyle array, one qualified enum name per skin, such as
		/// "Border3DStyle.Raised".
		/// </summary>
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

			Replace(ref body, "<type>", type);
			Replace(ref body, "<property>", property);

			foreach (var border in borders)
			{
				list += join + string.Format(value, border);
				join = ",\r\n";
			}

			Replace(ref body, "<values>", list);

			return body;
		}

		/// <summary>
		/// Emits a Color array of FromArgb calls in alpha, red, green, blue order, so opaque red is
		/// written as "Color.FromArgb(255,255,0,0)"; named colors become plain numbers.
		/// </summary>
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

			Replace(ref body, "<type>", type);
			Replace(ref body, "<property>", property);

			foreach (var color in colors)
			{
				// Values are joined with ",\r\n", so elements are comma-separated with no trailing
				// comma in either language.
				list += join + string.Format(value, color.A, color.R, color.G, color.B);
				join = ",\r\n";
			}

			Replace(ref body, "<values>", list);

			return body;
		}

		/// <summary>
		/// Replaces every occurrence, so one call fills all copies of a placeholder, and text
		/// already inserted is searched again by each later call.
		/// </summary>
		private void Replace(ref string str, string from, string to)
		{
			str = str.Replace(from, to);
		}
    }
}
