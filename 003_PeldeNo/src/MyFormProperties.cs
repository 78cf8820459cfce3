/*
 * Holds one snapshot of a form's appearance and behaviour settings and carries it between an XML
 * file and MyForm instances. A constructor fills the snapshot once, either by reading the file
 * through the decorator's helpers or by copying a form. SetProperties then writes the same
 * settings onto any form, so the pair copies one form's look onto another. Setters are private, so
 * outside code cannot change a snapshot after construction.
 */
using System.Xml;
using System.Drawing;
using System.Windows.Forms;

namespace PeldeNo
{
	public class MyFormProperties
	{
		/// <summary>
		/// Assigned only by the file constructor; the form-copy path leaves it null and never reads
		/// it.
		/// </summary>
		private MyFormDecorator Decorator;
		private Color m_BackColor;
		private Color m_BackColorShadow;
		private Color m_BorderColor;
		private Color m_TextCaptionColor;
		private Color m_TextCaptionColorShadow;
		private Color m_ForeColor;
		private System.Windows.Forms.Border3DStyle m_BorderStyle;
		private Percent m_CaptionBorderRoundPercent;
		private Percent m_ColorsDifferencePercent;
		private System.Drawing.ContentAlignment m_TextCaptionAlignment;
		private Shadow m_TextCaptionShadow;
		private bool m_IsResizable;
		private bool m_IsMoveable;
		private bool m_ShowClientBorder;
		private bool m_ShowCaptionBorder;
		private bool m_ShowTooltip;
		private Font m_TextCaptionFont;

		/// <summary>
		/// The decorator is stored before loading because the file is read at once; any load or
		/// conversion error escapes the constructor.
		/// </summary>
		public MyFormProperties(string filename, MyFormDecorator decorator)
		{
			Decorator = decorator;
			LoadProperties(filename);
		}

		/// <summary>
		/// Copies the given form's current settings, so form must not be null.
		/// </summary>
		public MyFormProperties(MyForm form)
		{
			LoadProperties(form);
		}

		/// <summary>
		/// Assigns each stored setting through the form's property setters, in the same order the
		/// form copy reads them.
		/// </summary>
		public void SetProperties(MyForm form)
		{
			form.BackColor = BackColor;
			form.BackColorShadow = BackColorShadow;
			form.BorderColor = BorderColor;
			form.TextCaptionColor = TextCaptionColor;
			form.TextCaptionColorShadow = TextCaptionColorShadow;
			form.ForeColor = ForeColor;
			form.BorderStyle = BorderStyle;
			form.CaptionBorderRoundPercent = CaptionBorderRoundPercent;
			form.ColorsDifferencePercent = ColorsDifferencePercent;
			form.TextCaptionAlignment = TextCaptionAlignment;
			form.TextCaptionShadow = TextCaptionShadow;
			form.IsResizable = IsResizable;
			form.IsMoveable = IsMoveable;
			form.ShowClientBorder = ShowClientBorder;
			form.ShowCaptionBorder = ShowCaptionBorder;
			form.ShowTooltip = ShowTooltip;
			form.TextCaptionFont = TextCaptionFont;
		}

		private void LoadProperties(MyForm f)
		{
			BackColor = f.BackColor;
			BackColorShadow = f.BackColorShadow;
			BorderColor = f.BorderColor;
			TextCaptionColor = f.TextCaptionColor;
			TextCaptionColorShadow = f.TextCaptionColorShadow;
			ForeColor = f.ForeColor;
			BorderStyle = f.BorderStyle;
			CaptionBorderRoundPercent = f.CaptionBorderRoundPercent;
			ColorsDifferencePercent = f.ColorsDifferencePercent;
			TextCaptionAlignment = f.TextCaptionAlignment;
			TextCaptionShadow = f.TextCaptionShadow;
			IsResizable = f.IsResizable;
			IsMoveable = f.IsMoveable;
			ShowClientBorder = f.ShowClientBorder;
			ShowCaptionBorder = f.ShowCaptionBorder;
			ShowTooltip = f.ShowTooltip;
			TextCaptionFont = f.TextCaptionFont;
		}

		/// <summary>
		/// Expects a root element named JdFormDecorator whose children are named after the
		/// properties. If that root is missing, SelectSingleNode returns null and the HasChildNodes
		/// check throws; if it has no children, every property keeps its type's default value.
		/// </summary>
		private void LoadProperties(string filename)
		{
			try {
				XmlDocument xmlDoc = new XmlDocument();
				xmlDoc.Load(filename);
				XmlNode xn = xmlDoc.SelectSingleNode("JdFormDecorator");
				if (xn.HasChildNodes) {
					// Each child is fetched with GetNode by property name and passed to the
					// decorator method for that property's type. The setters only store values, so
					// the assignments do not depend on one another's order.
					BackColor = Decorator.S2C(Decorator.GetNode(xn, "BackColor"));
					BackColorShadow = Decorator.S2C(Decorator.GetNode(xn, "BackColorShadow"));
					BorderColor = Decorator.S2C(Decorator.GetNode(xn, "BorderColor"));
					TextCaptionColor = Decorator.S2C(Decorator.GetNode(xn, "TextCaptionColor"));
					TextCaptionColorShadow = Decorator.S2C(Decorator.GetNode(xn, "TextCaptionColorShadow"));
					ForeColor = Decorator.S2C(Decorator.GetNode(xn, "ForeColor"));
					BorderStyle = Decorator.B3S(Decorator.GetNode(xn, "BorderStyle"));
					CaptionBorderRoundPercent = Decorator.P(Decorator.GetNode(xn, "CaptionBorderRoundPercent"));
					ColorsDifferencePercent = Decorator.P(Decorator.GetNode(xn, "ColorsDifferencePercent"));
					TextCaptionAlignment = Decorator.CA(Decorator.GetNode(xn, "TextCaptionAlignment"));
					TextCaptionShadow = Decorator.SW(Decorator.GetNode(xn, "TextCaptionShadow"));
					IsResizable = Decorator.B(Decorator.GetNode(xn, "IsResizable"));
					IsMoveable = Decorator.B(Decorator.GetNode(xn, "IsMoveable"));
					ShowClientBorder = Decorator.B(Decorator.GetNode(xn, "ShowClientBorder"));
					ShowCaptionBorder = Decorator.B(Decorator.GetNode(xn, "ShowCaptionBorder"));
					ShowTooltip = Decorator.B(Decorator.GetNode(xn, "ShowTooltip"));
					TextCaptionFont = Decorator.S2F(Decorator.GetNode(xn, "TextCaptionFont"));
					xn = null;
					xmlDoc = null;
				}
			} catch {
				throw;
			}
		}

		/// <summary>
		/// These setters only store the value, and only the two LoadProperties overloads call them.
		/// </summary>
		public Color BackColor
		{
			get { return m_BackColor; }
			private set { m_BackColor = value; }
		}

		public Color BackColorShadow	
		{
			get { return m_BackColorShadow; }
			private set { m_BackColorShadow = value; }
		}

		public Color BorderColor
		{
			get { return m_BorderColor; }
			private set { m_BorderColor = value; }
		}

		public Color TextCaptionColor
		{
			get { return m_TextCaptionColor; }
			private set { m_TextCaptionColor = value; }
		}

		public Color TextCaptionColorShadow
		{
			get { return m_TextCaptionColorShadow; }
			private set { m_TextCaptionColorShadow = value; }
		}

		public Color ForeColor
		{
			get { return m_ForeColor; }
			private set { m_ForeColor = value; }
		}

		public Border3DStyle BorderStyle
		{
			get { return m_BorderStyle; }
			private set { m_BorderStyle = value; }
		}

		public Percent CaptionBorderRoundPercent
		{
			get { return m_CaptionBorderRoundPercent; }
			private set { m_CaptionBorderRoundPercent = value; }
		}

		public Percent ColorsDifferencePercent
		{
			get { return m_ColorsDifferencePercent; }
			private set { m_ColorsDifferencePercent = value; }
		}

		public System.Drawing.ContentAlignment TextCaptionAlignment
		{
			get { return m_TextCaptionAlignment; }
			private set { m_TextCaptionAlignment = value; }
		}

		public Shadow TextCaptionShadow
		{
			get { return m_TextCaptionShadow; }
			private set { m_TextCaptionShadow = value; }
		}

		public bool IsResizable
		{
			get { return m_IsResizable; }
			private set { m_IsResizable = value; }
		}

		public bool IsMoveable
		{
			get { return m_IsMoveable; }
			private set { m_IsMoveable = value; }
		}

		public bool ShowClientBorder
		{
			get { return m_ShowClientBorder; }
			private set { m_ShowClientBorder = value; }
		}

		public bool ShowCaptionBorder
		{
			get { return m_ShowCaptionBorder; }
			private set { m_ShowCaptionBorder = value; }
		}

		public bool ShowTooltip
		{
			get { return m_ShowTooltip; }
			private set { m_ShowTooltip = value; }
		}
		
		public Font TextCaptionFont
		{
			get { return m_TextCaptionFont; }
			private set { m_TextCaptionFont = value; }
		}

	}
}
