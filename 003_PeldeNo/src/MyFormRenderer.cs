namespace PeldeNo {
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.Windows.Forms;

	/// <summary>
	/// Tool strip renderer that takes its colours from the hosting MyForm.
	/// </summary>
	public class MyFormRenderer : ToolStripProfessionalRenderer {
		/// <summary>
		/// Creates the renderer with a MyFormProfessionalColorTable
		/// </summary>
		public MyFormRenderer() : base(new MyFormProfessionalColorTable()) {
			// Square corners, so the edge drawn by the base renderer is not clipped into rounded
			// corners.
			this.RoundedEdges = false;
		}

		/// <summary>
		/// Overrides OnRenderToolStripBackground method
		/// </summary>
		protected override void OnRenderToolStripBackground(ToolStripRenderEventArgs e) {
			// The colour table reads its shades through Table, so Table.Form is pointed at this
			// strip's form before the base renderer asks the table for background colours.
			Form affiliatedForm = e.ToolStrip.FindForm();
			// A strip not yet on a form leaves Table.Form at whatever form was last seen. A form
			// that is not a MyForm makes this cast throw.
			if (affiliatedForm != null) Table.Form = (MyForm)affiliatedForm;
			base.OnRenderToolStripBackground(e);
		}

		/// <summary>
		/// Overrides OnRenderItemText method
		/// </summary>
		protected override void OnRenderItemText(ToolStripItemTextRenderEventArgs e) {
			Form affiliatedForm = e.ToolStrip.FindForm();
			// Set again here because item text can be repainted without the strip background being
			// repainted first.
			if (affiliatedForm != null) Table.Form = (MyForm)affiliatedForm;
			// The text colour is picked against the item's own back colour, so the text follows
			// whichever shade the item currently shows.
			e.Item.ForeColor = Table.ForeColor(e.Item.BackColor);
			base.OnRenderItemText(e);
		}

		/// <summary>
		/// Overrides OnRenderToolStripBorder method
		/// </summary>
		protected override void OnRenderToolStripBorder(ToolStripRenderEventArgs e) {
			// Drawn after the base border so the top line stays on top of it.
			base.OnRenderToolStripBorder(e);
			if (e.ToolStrip is MyFormStatusStrip) {
				// The top line uses the strip's back colour passed through the border shade. It is
				// one pixel wide and spans the full affected width.
				using (Pen pen = new Pen(Table.BorderColor(e.BackColor), 1)) e.Graphics.DrawLine(pen, e.AffectedBounds.Left, e.AffectedBounds.Top, e.AffectedBounds.Right, e.AffectedBounds.Top);
			}
		}
	}
}
