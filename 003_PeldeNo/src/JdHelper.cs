/*
 * Lays out and paints a custom window frame. From the outer bounds and a Padding it derives the
 * title bar, the icon slot, three caption-button slots and the caption text area, and it hit-tests
 * the frame edges. It also draws rounded gradient rectangles, Webdings caption glyphs and
 * message-box icon bitmaps. The layout methods chain: TitleBar feeds IconArea, which feeds both
 * title borders; Close sits left of the right border, Resize left of Close, and Minimize left of
 * Resize, while CaptionArea spans from the icon to Minimize. The static MyIcon is shared state, so
 * setting it changes the icon slot's size and the top and height of the border and button slots.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace PeldeNo
{
	static class JdHelper
	{
		/// <summary>
		/// Default side of the icon slot and width of each caption button, in pixels, and also the
		/// size of the message-box bitmaps.
		/// </summary>
		private const int iSize = 24;
		/// <summary>
		/// Backing for MyIcon; while it is null the icon slot falls back to iSize.
		/// </summary>
		private static Icon m_myicon;
		internal static Rectangle ClientArea(Rectangle rectangle, Padding padding)
		{
			// Each side shrinks by its padding, e.g. (0,0,400,300) with Left/Right/Bottom 4 and
			// Top 30 gives (4,30,392,266).
			if (padding == Padding.Empty) return rectangle;
			else return new Rectangle(rectangle.X + padding.Left, rectangle.Y + padding.Top, rectangle.Width - padding.Horizontal, rectangle.Height - padding.Vertical);
		}

		/// <summary>
		/// padding.Bottom is used as the inset from the top and as the gap below the bar, so the
		/// height is padding.Top minus twice padding.Bottom. With the example bounds this is
		/// (4,4,392,22); a Top smaller than twice Bottom gives a negative height.
		/// </summary>
		internal static Rectangle TitleBar(Rectangle rectangle, Padding padding)
		{
			return new Rectangle(rectangle.X+padding.Left, rectangle.Y+ padding.Bottom, rectangle.Width-padding.Horizontal, padding.Top-2*padding.Bottom);
		}

		/// <summary>
		/// Spans from the icon slot's right edge to the minimize slot's left edge at the title
		/// bar's top and height, which is (40,4,272,22) in the example.
		/// </summary>
		internal static Rectangle CaptionArea(Rectangle rectangle, Padding padding)
		{
			Rectangle r=TitleBar(rectangle, padding);
			Rectangle ri=IconArea(rectangle, padding);
			Rectangle ra=MinimizeArea(rectangle, padding);
			return new Rectangle(ri.Right, r.Top, ra.Left-ri.Right, r.Height);
		}

		/// <summary>
		/// Returns a code for the frame region under point, or 0 when there is none. Checks run in
		/// order and the first hit wins: left edge 10, right edge 11, top strip 12, top-left 13,
		/// top-right 14, bottom strip 15, bottom-left 16, bottom-right 17.
		/// </summary>
		internal static int IsOnResizeArea(Point point, Rectangle rectangle, Padding padding)
		{
			// Corner size. The edge strips stop this many pixels short of each end, so no edge
			// claims the 6×6 corner squares.
			int i = 6;
			Rectangle r = new Rectangle(rectangle.Left, rectangle.Top + i, padding.Left, rectangle.Height - i * 2);
			if (r.Contains(point)) return 10;
			r = new Rectangle(rectangle.Right - padding.Right, rectangle.Top + i, padding.Right, rectangle.Height - i * 2);
			if (r.Contains(point)) return 11;
			// The top strip is padding.Bottom tall, which matches the band above the title bar.
			r = new Rectangle(rectangle.Left + i, rectangle.Top, rectangle.Width - i * 2, padding.Bottom);
			if (r.Contains(point)) return 12;
			r = new Rectangle(rectangle.Left, rectangle.Top, i, i);
			if (r.Contains(point)) return 13;
			r = new Rectangle(rectangle.Right - i, rectangle.Top, i, i);
			if (r.Contains(point)) return 14;
			r = new Rectangle(rectangle.Left + i, rectangle.Bottom - padding.Bottom, rectangle.Width - i * 2, padding.Bottom);
			if (r.Contains(point)) return 15;
			r = new Rectangle(rectangle.Left, rectangle.Bottom - i, i, i);
			if (r.Contains(point)) return 16;
			r = new Rectangle(rectangle.Right - i, rectangle.Bottom - i, i, i);
			if (r.Contains(point)) return 17;
			return 0;	
		}

		/// <summary>
		/// 12-pixel band just left of the icon slot, sharing its top and height: (4,3,12,24) in the
		/// example.
		/// </summary>
		internal static Rectangle TitleBorderLeft(Rectangle rectangle, Padding padding)
		{
			Rectangle ri = IconArea(rectangle, padding);
			return new Rectangle(ri.Left-12, ri.Top, 12, ri.Height);
		}
		internal static Icon MyIcon
		{
			get { return m_myicon; }
			set { m_myicon = value; }
		}

		/// <summary>
		/// The slot is the icon's size plus 8 pixels, or iSize square without an icon, placed 12
		/// pixels in from the title bar's left and centred with integer halves. A bar height of 22
		/// and no icon give k = 11 - 12 = -1, so the slot is (16,3,24,24) and overhangs the bar by
		/// one pixel each way.
		/// </summary>
		internal static Rectangle IconArea(Rectangle rectangle, Padding padding)
		{
			Rectangle r = TitleBar(rectangle, padding);
			int i = iSize;
			int j = iSize;
			if (MyIcon != null)
			{
				i = MyIcon.Width + 8;
				j = MyIcon.Height + 8;
			}
			int k=r.Height / 2 - j / 2;
			return new Rectangle( r.Left+12, r.Top + k, i, j);
		}

		/// <summary>
		/// Mirrors TitleBorderLeft at the title bar's right end, taking its top and height from the
		/// icon slot: (384,3,12,24) in the example.
		/// </summary>
		internal static Rectangle TitleBorderRight(Rectangle rectangle, Padding padding)
		{
			Rectangle r = TitleBar(rectangle, padding);
			Rectangle ri = TitleBorderLeft(rectangle, padding);
			return new Rectangle(r.Right - 12, ri.Top, 12, ri.Height);
		}

		/// <summary>
		/// Buttons are laid out right to left, each iSize wide. Close ends at the right border (x
		/// 360), then Resize and Minimize each step one width further left (336, 312).
		/// </summary>
		internal static Rectangle CloseArea(Rectangle rectangle, Padding padding)
		{
			Rectangle r = TitleBorderRight(rectangle, padding);
			return new Rectangle(r.Left - iSize, r.Top, iSize, r.Height);
		}

		internal static Rectangle ResizeArea(Rectangle rectangle, Padding padding)
		{
			Rectangle r = CloseArea(rectangle, padding);
			return new Rectangle(r.Left - r.Width, r.Top, r.Width, r.Height);
		}

		internal static Rectangle MinimizeArea(Rectangle rectangle, Padding padding)
		{
			Rectangle r = ResizeArea(rectangle, padding);
			return new Rectangle(r.Left - r.Width, r.Top, r.Width, r.Height);
		}

		/// <summary>
		/// Draws one 12-point Webdings glyph centred in r. The character depends on type, and for
		/// Resize also on whether the window is maximized; any other type keeps the default
		/// character.
		/// </summary>
		private static void DrawCaptionButton(Graphics gp, Rectangle r, Color c, ButtonsType type, FormWindowState state=FormWindowState.Normal)
		{
			string sc = "r";
			if(type==ButtonsType.Minimize) sc="0";
			if(type==ButtonsType.Resize) sc=(state==FormWindowState.Maximized?"2":"1");
			using (Font f = new Font("Webdings", 12, FontStyle.Regular))
			{
				using (StringFormat sf = new StringFormat())
				{
					sf.Alignment = StringAlignment.Center;
					sf.LineAlignment = StringAlignment.Center;
					using (SolidBrush b = new SolidBrush(c)) gp.DrawString(sc, f, b, r, sf);
				}
			}
		}

		internal static void DrawMinimize(Graphics gp, Rectangle rectangle, Color color, Padding padding)
		{
			Rectangle rm = MinimizeArea(rectangle, padding);
			DrawCaptionButton(gp, rm, color,ButtonsType.Minimize);
		}

		internal static void DrawResize(Graphics gp, Rectangle rectangle, Color color, Padding padding, FormWindowState state)
		{
			Rectangle ra = ResizeArea(rectangle, padding);
			DrawCaptionButton(gp, ra, color, ButtonsType.Resize, state);
		}

		internal static void DrawClose(Graphics gp, Rectangle rectangle, Color color, Padding padding)
		{
			Rectangle rc = CloseArea(rectangle, padding);
			DrawCaptionButton(gp, rc, color, ButtonsType.Close);
		}

		/// <summary>
		/// Rectangle is a value copy, so inflating it draws the border one pixel outside the given
		/// bounds without changing the caller's rectangle.
		/// </summary>
		internal static void DrawBorder3D(Graphics gp, Rectangle rectangle, Border3DStyle style)
		{
			rectangle.Inflate(1, 1);
			ControlPaint.DrawBorder3D(gp, rectangle, style);
		}

		/// <summary>
		/// Outline with a radius per corner: r1 top-left, r2 top-right, r3 bottom-right, r4
		/// bottom-left. Each corner is a Bezier from the end of one side to the start of the next,
		/// with its first control point on the corner. The caller owns and disposes the path.
		/// </summary>
		internal static GraphicsPath RoundRect(RectangleF rectangle, float r1, float r2, float r3, float r4)
		{
			float x = rectangle.X;	float y = rectangle.Y;	float width = rectangle.Width;	float height = rectangle.Height;
			GraphicsPath p = new GraphicsPath();
			p.AddBezier(x,y+r1,x,y,x+r1,y,x+r1,y);
			p.AddLine(x+r1,y,x+width-r2,y);
			p.AddBezier(x+width-r2,y,x+width,y,x+width,y+r2,x+width,y+r2);
			p.AddLine(x+width,y+r2,x+width,y+height-r3);
			p.AddBezier(x+width,y+height-r3,x+width,y+height,x+width-r3,y+height,x+width-r3,y+height);
			p.AddLine(x+width-r3,y+height,x+r4,y+height);
			p.AddBezier(x+r4,y+height,x,y+height,x,y+height-r4,x,y+height-r4);
			p.AddLine(x,y+height-r4,x,y+r1);
			return p;
		}

		internal static void DrawRectBorder(Graphics gp, Rectangle rectangle, Color backcolor, Color backcolorshadow, Percent colorsdifferencepercent, bool showborder, bool drawbackground=true)
		{
			// Fill and outline cover two pixels beyond the given bounds on every side.
			rectangle.Inflate(2, 2);
			Color c = Color.Empty;
			// When IsEqualTo treats the two colors as matching within the percent, the outline
			// comes from backcolor via Change, -0.5 for a light color and +0.5 otherwise; if they
			// differ, the shadow color is used.
			if (backcolor.IsEqualTo(backcolorshadow, colorsdifferencepercent))
			{
				if (backcolor.IsLightColor()) c = backcolor.Change(-0.5);
				else c = backcolor.Change(0.5);
			}
			else
			{
				c = backcolorshadow;
			}
			using (GraphicsPath p = RoundRect(rectangle, 2, 2, 2, 2))
			{
				if(drawbackground) using (SolidBrush b = new SolidBrush(backcolor)) gp.FillPath(b, p);
				if (showborder)
				{
					using (Pen pe = new Pen(c, 1))
					{
						pe.Alignment = PenAlignment.Center;
						pe.LineJoin = LineJoin.Round;
						gp.DrawPath(pe, p);
					}
				}
			}
		}

		/// <summary>
		/// Uses the same inflation as DrawRectBorder but fills with a vertical five-stop gradient.
		/// InterpolationColors replaces the brush's two constructor colors, so only its rectangle
		/// and direction still apply.
		/// </summary>
		internal static void DrawRect(Graphics gp, Rectangle rectangle, Color backcolor, Color backcolorshadow, float round, bool drawborder, Percent colorsdifferencepercent)
		{
			rectangle.Inflate(2, 2);
			using (GraphicsPath p = RoundRect(rectangle, round, round, round, round))
			{
				using (LinearGradientBrush b = new LinearGradientBrush(rectangle, backcolor, backcolorshadow, LinearGradientMode.Vertical))
				{
					ColorBlend cb = new ColorBlend();
					Color[] colors = new Color[5];
					colors[0] = backcolor;
					colors[4] = backcolor;
					// backcolor sits at both ends and the half mix of both colors in the middle;
					// colors[1] blends the shadow with that middle tone and colors[3] blends
					// backcolor with it.
					colors[2] = backcolor.Mix(backcolorshadow, 0.5);
					colors[1] = backcolorshadow.Mix(colors[2], 0.5);
					colors[3] = backcolor.Mix(colors[2], 0.5);
					// Must match the colors array in length and run from 0 to 1, or GDI+ rejects
					// the blend.
					float[] Position = new float[] { 0f, 0.03f, 0.4f, 0.6f, 1f };
					cb.Colors = colors;
					cb.Positions = Position;
					b.InterpolationColors = cb;
					gp.FillPath(b, p);
				}
				if (drawborder)
				{
					// Same outline color rule as DrawRectBorder.
					if (backcolor.IsEqualTo(backcolorshadow, colorsdifferencepercent))
					{
						if (backcolor.IsLightColor()) using (Pen pe = new Pen(backcolor.Change(-0.5), 1)) gp.DrawPath(pe, p);
						else using (Pen pe = new Pen(backcolor.Change(0.5), 1)) gp.DrawPath(pe, p);
					}
					else
					{
						using (Pen pe = new Pen(backcolorshadow, 1)) gp.DrawPath(pe, p);
					}
				}
			}
		}

		/// <summary>
		/// Renders one outlined character on an iSize bitmap in a color picked by the icon type.
		/// Error, Stop, Warning and Information share values with Hand, Exclamation and Asterisk,
		/// so they match too. Any other type leaves r empty and returns the bitmap with nothing
		/// drawn. The caller owns the bitmap.
		/// </summary>
		public static Bitmap MsgBoxIcon(MessageBoxIcon type)
		{
			string r = string.Empty;
			Bitmap bmp = new Bitmap(iSize, iSize);
			bmp.MakeTransparent(Color.White);
			System.Drawing.Graphics gp = System.Drawing.Graphics.FromImage(bmp);
			gp.SmoothingMode=SmoothingMode.HighQuality;
			gp.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit;
			Rectangle rectangle = new Rectangle(0, 0, bmp.Width, bmp.Height);
			Color color = Color.White;
			if (type == MessageBoxIcon.Question)
			{
				color=Color.Green;
				r ="?";
			}
			if (type == MessageBoxIcon.Hand)
			{
				color=Color.Red;
				r = "X";
			}
			if (type == MessageBoxIcon.Exclamation)
			{
				color=Color.Yellow;
				r = "!";
			}
			if (type == MessageBoxIcon.Asterisk)
			{
				color=Color.Blue;
				r = "i";
			}
			if (!string.IsNullOrEmpty(r))
			{
				using (GraphicsPath gpath = new GraphicsPath())
				{
					using (Font font = new Font("Courier New", 24, FontStyle.Bold))
					{
						using (StringFormat sf = new StringFormat())
						{
							sf.Alignment = StringAlignment.Center;
							sf.LineAlignment = StringAlignment.Near;
							// The character becomes a path, centred horizontally at the top, so it
							// can be stroked and then filled.
							gpath.AddString(r, font.FontFamily, (int)font.Style, font.Size, rectangle, sf);
							// A 6-pixel stroke in the color mixed with white goes first; the fill
							// drawn after it covers the stroke's inner half and leaves an outer
							// ring.
							using (Pen bd = new Pen(color.Mix(Color.White, 0.8), 6))
							{
								bd.Alignment = PenAlignment.Center;
								bd.LineJoin = LineJoin.Round;
								gp.DrawPath(bd, gpath);
							}
							using (SolidBrush b = new SolidBrush(color)) gp.FillPath(b, gpath);
						}
					}
				}
			}
			// Only the Graphics is released; the bitmap is handed to the caller.
			gp.Dispose();
			return bmp;
		}
	}
}
