using System;
using System.ComponentModel;

namespace PeldeNo
{
    /// <summary>
    /// The dialog that edits a window's look: a property grid on the "JdForm" properties of
    /// Decorator.Form, or of the editor itself when that is null, with Open, Save and Restore.
    /// </summary>
    public class MyFormEditor : MyForm
    {
        System.Windows.Forms.PropertyGrid Grid = new System.Windows.Forms.PropertyGrid();

        public MyFormEditor()
        {
            this.Text = "JdForm Decorator";
            this.Size = new System.Drawing.Size(420, 560);
            this.Grid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Grid.BrowsableAttributes = new AttributeCollection(new CategoryAttribute("JdForm"));
            MyFormToolStrip tools = new MyFormToolStrip { Dock = System.Windows.Forms.DockStyle.Top, Height = 25 };
            tools.Items.Add("Open", null, (s, e) => { this.Decorator.Open(); this.Grid.Refresh(); });
            tools.Items.Add("Save", null, (s, e) => { this.Decorator.Save(); this.Grid.Refresh(); });
            tools.Items.Add("Restore", null, (s, e) => { this.Decorator.RestoreProperties(); this.Grid.Refresh(); });
            MyFormButton ok = new MyFormButton { Text = "OK", DialogResult = System.Windows.Forms.DialogResult.OK, Dock = System.Windows.Forms.DockStyle.Bottom };
            // Added in this order so the grid fills what the strip and the button leave.
            this.Controls.Add(this.Grid);
            this.Controls.Add(tools);
            this.Controls.Add(ok);
            this.AcceptButton = ok;
        }

        protected override void OnLoad(EventArgs e)
        {
            if (this.Decorator.Form == null) this.Decorator.Form = this;
            this.Grid.SelectedObject = this.Decorator.Form;
            base.OnLoad(e);
        }
    }
}
