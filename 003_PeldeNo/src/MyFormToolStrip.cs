/*
 * Provides a tool strip drawn by MyFormRenderer and a button that paints itself in the colors of
 * the MyForm hosting it. The button tracks hover and press state from mouse events and invalidates
 * on each change. On paint it fills a rounded gradient, outlines it, and draws centred text in a
 * color derived from the gradient colors.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace PeldeNo
{
	public class MyFormToolStrip : ToolStrip
	{
		public MyFormToolStrip()
			: base()
		{
			Renderer = new MyFormRenderer();
			// With auto-sizing off, the strip keeps whatever size it is given.
			AutoSize = false;
			BringToFront();
		}

	}

	public class MyFormButton : Button
	{
		/// <summary>
		/// Client area less one pixel in width and height, so the outline's right and bottom edges
		/// fall inside the control; refreshed on creation and on resize.
		/// </summary>
		private Rectangle rect;
		private bool selected = false;
		private bool pressed = false;

		public MyFormButton()
			: base()
		{

		}

		protected override void OnCreateControl()
		{
			SuspendLayout();
			base.OnCreateControl();
			rect = new Rectangle(ClientRectangle.X, ClientRectangle.Y, ClientRectangle.Width - 1, ClientRectangle.Height - 1);
			ResumeLayout();
		}

		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);
			rect = new Rectangle(ClientRectangle.X, ClientRectangle.Y, ClientRectangle.Width - 1, ClientRectangle.Height - 1);
		}

		protected override void OnPaint(PaintEventArgs pevent)
		{
			base.OnPaint(pevent);
			// This is a direct cast, so a host form of another type throws; with no form yet,
			// painting stops after the base paint.
			MyForm f = (MyForm)FindForm();
			if (f == null) return;
			Graphics gp = pevent.Graphics;
			// The parent's background is painted first so the corners outside the rounded shape
			// show the parent.
			ButtonRenderer.DrawParentBackground(gp, ClientRectangle, this);
			gp.SmoothingMode = SmoothingMode.HighQuality;
			Color upcolor = Color.Empty;
			Color downcolor = Color.Empty;
			DrawButton(gp, f, out upcolor, out downcolor);
			DrawText(gp, upcolor, downcolor);
		}

		protected override void OnMouseEnter(EventArgs e)
		{
			base.OnMouseEnter(e);
			selected = true;
			this.Invalidate();
		}

		protected override void OnMouseLeave(EventArgs e)
		{
			base.OnMouseLeave(e);
			selected = false;
			this.Invalidate();
		}

		protected override void OnMouseUp(MouseEventArgs mevent)
		{
			base.OnMouseUp(mevent);
			pressed = false;
			this.Invalidate();
		}

		protected override void OnMouseDown(MouseEventArgs mevent)
		{
			base.OnMouseDown(mevent);
			pressed = true;
			this.Invalidate();
		}

		private void DrawText(Graphics gp, Color upcolor, Color downcolor)
		{
			Rectangle r = rect;
			// Text shifts one pixel down and right while pressed.
			if (pressed) r.Offset(1, 1);
			// Text color is BlackAndWhite of the top color, or of the bottom color when Diff
			// between them is negative.
			Color c = upcolor.BlackAndWhite();
			double cd = upcolor.Diff(downcolor);
			if (cd < 0) c = downcolor.BlackAndWhite();
			TextRenderer.DrawText(gp, Text, Font, r, c, Color.Transparent, TextFormatFlags.EndEllipsis | TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
		}

		private void DrawButton(Graphics gp, MyForm f, out Color upcolor, out Color downcolor)
		{
			Color d = Color.Empty;
			// Outline and lower gradient color: the shadow color, unless IsEqualTo treats it as
			// matching BackColor, in which case BackColor is shifted by Change(-0.25) if light and
			// +0.25 otherwise.
			if (f.BackColor.IsEqualTo(f.BackColorShadow, f.ColorsDifferencePercent))
			{
				if (f.BackColor.IsLightColor()) d = f.BackColor.Change(-0.25);
				else d = f.BackColor.Change(0.25);
			}
			else
			{
				d = f.BackColorShadow;
			}
			upcolor = f.BackColor;
			downcolor = d;
			if (selected)
			{
				upcolor = f.BackColor.Change(0.1);
				downcolor = d.Change(0.1);
			}
			// Checked after hover, so a press overrides it and reverses the gradient, while the
			// outline stays d.
			if (pressed)
			{
				upcolor = d;
				downcolor = f.BackColor;
			}
			using (GraphicsPath p = JdHelper.RoundRect(rect, 2, 2, 2, 2))
			{
				using (Brush b = new LinearGradientBrush(rect, upcolor, downcolor, LinearGradientMode.Vertical))
				{
					gp.FillPath(b, p);
				}
				using (Pen bd = new Pen(d, 1))
				{ 
					bd.Alignment=PenAlignment.Center;
					bd.LineJoin=LineJoin.Round;
					gp.DrawPath(bd, p);
				}
			}
		}

	}
}
