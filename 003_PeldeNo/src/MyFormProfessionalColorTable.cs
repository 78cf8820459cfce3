namespace PeldeNo {
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.Windows.Forms;

	/// <summary>
	/// Professional color table that maps the standard colours onto the MyForm theme.
	/// </summary>
	public class MyFormProfessionalColorTable : ProfessionalColorTable {
		/// <summary>
		/// Creates the color table
		/// </summary>
		public MyFormProfessionalColorTable() : base() {
		}

		/// <summary>
		/// Overrides Get accessor method for ButtonCheckedGradientBegin property
		/// </summary>
		public override Color ButtonCheckedGradientBegin {
			get {
				// Every override passes the base colour into Table, so each value tracks the form
				// that Table.Form held when the property was read. Checked buttons reuse the
				// selected shade, so a checked button looks the same as a hovered one.
				return Table.BackColorSelected(base.ButtonCheckedGradientBegin);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ButtonCheckedGradientEnd property
		/// </summary>
		public override Color ButtonCheckedGradientEnd {
			get {
				return Table.BackColorSelected(base.ButtonCheckedGradientEnd);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ButtonCheckedGradientMiddle property
		/// </summary>
		public override Color ButtonCheckedGradientMiddle {
			get {
				return Table.BackColorSelected(base.ButtonCheckedGradientMiddle);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ButtonCheckedHighlight property
		/// </summary>
		public override Color ButtonCheckedHighlight {
			get {
				return Table.BackColorSelected(base.ButtonCheckedHighlight);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ButtonCheckedHighlightBorder property
		/// </summary>
		public override Color ButtonCheckedHighlightBorder {
			get {
				// All highlight borders use the border shade, whatever the fill state. This keeps
				// one outline colour for checked, pressed and selected buttons.
				return Table.BorderColor(base.ButtonCheckedHighlightBorder);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ButtonPressedBorder property
		/// </summary>
		public override Color ButtonPressedBorder {
			get {
				return Table.BorderColor(base.ButtonPressedBorder);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ButtonPressedGradientBegin property
		/// </summary>
		public override Color ButtonPressedGradientBegin {
			get {
				// The begin, middle and end stops all map to the same pressed shade. The base
				// gradient therefore collapses to a flat fill in the form's colour.
				return Table.BackColorPressed(base.ButtonPressedGradientBegin);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ButtonPressedGradientEnd property
		/// </summary>
		public override Color ButtonPressedGradientEnd {
			get {
				return Table.BackColorPressed(base.ButtonPressedGradientEnd);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ButtonPressedGradientMiddle property
		/// </summary>
		public override Color ButtonPressedGradientMiddle {
			get {
				return Table.BackColorPressed(base.ButtonPressedGradientMiddle);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ButtonPressedHighlight property
		/// </summary>
		public override Color ButtonPressedHighlight {
			get {
				// The pressed highlight uses the pressed shade rather than a lighter tint. The
				// highlight blends into the pressed fill.
				return Table.BackColorPressed(base.ButtonPressedHighlight);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ButtonPressedHighlightBorder property
		/// </summary>
		public override Color ButtonPressedHighlightBorder {
			get {
				return Table.BorderColor(base.ButtonPressedHighlightBorder);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ButtonSelectedBorder property
		/// </summary>
		public override Color ButtonSelectedBorder {
			get {
				// A hovered button is outlined with the form's border shade.
				return Table.BorderColor(base.ButtonSelectedBorder);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ButtonSelectedGradientBegin property
		/// </summary>
		public override Color ButtonSelectedGradientBegin {
			get {
				// All three selected gradient stops take the selected shade, giving a flat hover
				// fill.
				return Table.BackColorSelected(base.ButtonSelectedGradientBegin);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ButtonSelectedGradientEnd property
		/// </summary>
		public override Color ButtonSelectedGradientEnd {
			get {
				return Table.BackColorSelected(base.ButtonSelectedGradientEnd);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ButtonSelectedGradientMiddle property
		/// </summary>
		public override Color ButtonSelectedGradientMiddle {
			get {
				return Table.BackColorSelected(base.ButtonSelectedGradientMiddle);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ButtonSelectedHighlight property
		/// </summary>
		public override Color ButtonSelectedHighlight {
			get {
				return Table.BackColorSelected(base.ButtonSelectedHighlight);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ButtonSelectedHighlightBorder property
		/// </summary>
		public override Color ButtonSelectedHighlightBorder {
			get {
				return Table.BorderColor(base.ButtonSelectedHighlightBorder);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for CheckBackground property
		/// </summary>
		public override Color CheckBackground {
			get {
				// A check box that is neither hovered nor pressed sits on the normal back shade,
				// so it shows no box of its own.
				return Table.BackColor(base.CheckBackground);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for CheckPressedBackground property
		/// </summary>
		public override Color CheckPressedBackground {
			get {
				return Table.BackColorPressed(base.CheckPressedBackground);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for CheckSelectedBackground property
		/// </summary>
		public override Color CheckSelectedBackground {
			get {
				return Table.BackColorSelected(base.CheckSelectedBackground);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for GripDark property
		/// </summary>
		public override Color GripDark {
			get {
				// Both grip shades map to the normal back shade. The grip dots then take the same
				// colour as the strip.
				return Table.BackColor(base.GripDark);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for GripLight property
		/// </summary>
		public override Color GripLight {
			get {
				return Table.BackColor(base.GripLight);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ImageMarginGradientBegin property
		/// </summary>
		public override Color ImageMarginGradientBegin {
			get {
				// The image margin of drop-down menus blends with the menu body because every stop
				// uses the back shade.
				return Table.BackColor(base.ImageMarginGradientBegin);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ImageMarginGradientEnd property
		/// </summary>
		public override Color ImageMarginGradientEnd {
			get {
				return Table.BackColor(base.ImageMarginGradientEnd);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ImageMarginGradientMiddle property
		/// </summary>
		public override Color ImageMarginGradientMiddle {
			get {
				return Table.BackColor(base.ImageMarginGradientMiddle);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ImageMarginRevealedGradientBegin property
		/// </summary>
		public override Color ImageMarginRevealedGradientBegin {
			get {
				// The revealed margin uses the same shade as the normal margin, so revealing it
				// causes no visible change.
				return Table.BackColor(base.ImageMarginRevealedGradientBegin);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ImageMarginRevealedGradientEnd property
		/// </summary>
		public override Color ImageMarginRevealedGradientEnd {
			get {
				return Table.BackColor(base.ImageMarginRevealedGradientEnd);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ImageMarginRevealedGradientMiddle property
		/// </summary>
		public override Color ImageMarginRevealedGradientMiddle {
			get {
				return Table.BackColor(base.ImageMarginRevealedGradientMiddle);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for MenuBorder property
		/// </summary>
		public override Color MenuBorder {
			get {
				// The drop-down outline uses the border shade.
				return Table.BorderColor(base.MenuBorder);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for MenuItemBorder property
		/// </summary>
		public override Color MenuItemBorder {
			get {
				// A menu item's border maps to the back shade rather than the border shade, so
				// hovered menu items show no separate outline.
				return Table.BackColor(base.MenuItemBorder);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for MenuItemPressedGradientBegin property
		/// </summary>
		public override Color MenuItemPressedGradientBegin {
			get {
				// Pressed top-level menu items share the pressed shade with pressed buttons.
				return Table.BackColorPressed(base.MenuItemPressedGradientBegin);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for MenuItemPressedGradientEnd property
		/// </summary>
		public override Color MenuItemPressedGradientEnd {
			get {
				return Table.BackColorPressed(base.MenuItemPressedGradientEnd);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for MenuItemPressedGradientMiddle property
		/// </summary>
		public override Color MenuItemPressedGradientMiddle {
			get {
				return Table.BackColorPressed(base.MenuItemPressedGradientMiddle);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for MenuItemSelected property
		/// </summary>
		public override Color MenuItemSelected {
			get {
				// MenuItemSelected and the selected gradient stops all map to the selected shade.
				// Solid and gradient hover fills therefore match.
				return Table.BackColorSelected(base.MenuItemSelected);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for MenuItemSelectedGradientBegin property
		/// </summary>
		public override Color MenuItemSelectedGradientBegin {
			get {
				return Table.BackColorSelected(base.MenuItemSelectedGradientBegin);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for MenuItemSelectedGradientEnd property
		/// </summary>
		public override Color MenuItemSelectedGradientEnd {
			get {
				return Table.BackColorSelected(base.MenuItemSelectedGradientEnd);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for MenuStripGradientBegin property
		/// </summary>
		public override Color MenuStripGradientBegin {
			get {
				// The menu bar is filled with the border shade, not the back shade. This sets it
				// apart from tool strips and status strips.
				return Table.BorderColor(base.MenuStripGradientBegin);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for MenuStripGradientEnd property
		/// </summary>
		public override Color MenuStripGradientEnd {
			get {
				return Table.BorderColor(base.MenuStripGradientEnd);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for OverflowButtonGradientBegin property
		/// </summary>
		public override Color OverflowButtonGradientBegin {
			get {
				// The overflow button matches the strip background, so it has no fill of its own
				// until hovered.
				return Table.BackColor(base.OverflowButtonGradientBegin);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for OverflowButtonGradientEnd property
		/// </summary>
		public override Color OverflowButtonGradientEnd {
			get {
				return Table.BackColor(base.OverflowButtonGradientEnd);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for OverflowButtonGradientMiddle property
		/// </summary>
		public override Color OverflowButtonGradientMiddle {
			get {
				return Table.BackColor(base.OverflowButtonGradientMiddle);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for RaftingContainerGradientBegin property
		/// </summary>
		public override Color RaftingContainerGradientBegin {
			get {
				// Rafting containers use the border shade, like the menu bar.
				return Table.BorderColor(base.RaftingContainerGradientBegin);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for RaftingContainerGradientEnd property
		/// </summary>
		public override Color RaftingContainerGradientEnd {
			get {
				return Table.BorderColor(base.RaftingContainerGradientEnd);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for SeparatorDark property
		/// </summary>
		public override Color SeparatorDark {
			get {
				// Both separator lines map to the border shade, so the usual two-tone separator
				// becomes a single colour.
				return Table.BorderColor(base.SeparatorDark);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for SeparatorLight property
		/// </summary>
		public override Color SeparatorLight {
			get {
				return Table.BorderColor(base.SeparatorLight);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for StatusStripGradientBegin property
		/// </summary>
		public override Color StatusStripGradientBegin {
			get {
				// Status strips get the back shade here. The renderer adds their top line
				// separately in OnRenderToolStripBorder.
				return Table.BackColor(base.StatusStripGradientBegin);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for StatusStripGradientEnd property
		/// </summary>
		public override Color StatusStripGradientEnd {
			get {
				return Table.BackColor(base.StatusStripGradientEnd);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ToolStripBorder property
		/// </summary>
		public override Color ToolStripBorder {
			get {
				// The tool strip outline uses the same border shade as menus and buttons.
				return Table.BorderColor(base.ToolStripBorder);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ToolStripContentPanelGradientBegin property
		/// </summary>
		public override Color ToolStripContentPanelGradientBegin {
			get {
				// Content panel, drop-down and panel backgrounds all take the normal back shade,
				// so docked areas match the strips they hold.
				return Table.BackColor(base.ToolStripContentPanelGradientBegin);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ToolStripContentPanelGradientEnd property
		/// </summary>
		public override Color ToolStripContentPanelGradientEnd {
			get {
				return Table.BackColor(base.ToolStripContentPanelGradientEnd);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ToolStripDropDownBackground property
		/// </summary>
		public override Color ToolStripDropDownBackground {
			get {
				return Table.BackColor(base.ToolStripDropDownBackground);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ToolStripGradientBegin property
		/// </summary>
		public override Color ToolStripGradientBegin {
			get {
				// Every tool strip gradient stop maps to the back shade, giving a flat strip in
				// the form's colour.
				return Table.BackColor(base.ToolStripGradientBegin);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ToolStripGradientEnd property
		/// </summary>
		public override Color ToolStripGradientEnd {
			get {
				return Table.BackColor(base.ToolStripGradientEnd);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ToolStripGradientMiddle property
		/// </summary>
		public override Color ToolStripGradientMiddle {
			get {
				return Table.BackColor(base.ToolStripGradientMiddle);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ToolStripPanelGradientBegin property
		/// </summary>
		public override Color ToolStripPanelGradientBegin {
			get {
				return Table.BackColor(base.ToolStripPanelGradientBegin);
			}
		}

		/// <summary>
		/// Overrides Get accessor method for ToolStripPanelGradientEnd property
		/// </summary>
		public override Color ToolStripPanelGradientEnd {
			get {
				return Table.BackColor(base.ToolStripPanelGradientEnd);
			}
		}
	}
}
