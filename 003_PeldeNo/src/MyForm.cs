/*
 * Turns a Windows Forms window into a borderless form that draws its own caption bar, border,
 * icon, caption text and close, maximize and minimize buttons. It answers the system's hit tests
 * itself, so the caption can still be dragged and the edges still resized. Each appearance
 * property stores its value and calls Invalidate, which repaints the form through OnPaint and, via
 * OnInvalidated, its direct child controls. OnPaint, WndProc and the mouse handlers all get their
 * areas from JdHelper using the same ClientRectangle and Padding, so drawn buttons, clickable
 * spots and the drag region stay aligned. The constructor creates the tooltip that OnLoad
 * configures and OnMouseMove shows.
 */
using System;
using System.ComponentModel;

namespace PeldeNo
{
    /// <summary>
    /// Base form whose whole non-client look and behaviour is produced in client code: painting in
    /// OnPaint, moving and resizing in WndProc, and caption buttons in OnMouseMove and OnMouseDown.
    /// </summary>
    public class MyForm : System.Windows.Forms.Form
    {
        #region Constants

        /// <summary>
        /// Win32 message, hit-test and system-command codes compared against Message.Msg, WParam
        /// and Result in WndProc.
        /// </summary>
        protected const int WM_NCHITTEST = 0x84;
        protected const int WM_NCLBUTTONDOWN = 0xA1;
        protected const int WM_SYSCOMMAND = 0x112;
        /// <summary>
        /// Returned from WM_NCHITTEST to make the system treat a client point as caption, which
        /// lets the user drag the window. It is also the WParam of a caption WM_NCLBUTTONDOWN.
        /// </summary>
        protected const int HTCAPTION = 0x2;
        protected const int SC_MOVE = 0xF010;
        protected const int WM_NCLBUTTONDBLCLK = 0x00A3;
        /// <summary>
        /// Duration in milliseconds passed to ToolTip.Show, so each caption-button tooltip hides
        /// itself after one second.
        /// </summary>
        protected const int TTDelay = 1000;

        #endregion
        #region Variables

        /// <summary>
        /// When not null, OnPaint draws this bitmap in the icon area in preference to Icon.
        /// </summary>
        System.Drawing.Bitmap _IconImage = null;
        /// <summary>
        /// Starts as a blank 24x24 icon from EmptyIcon rather than null, so the Icon getter and the
        /// constructor's hand-off to JdHelper have an object from the start.
        /// </summary>
        System.Drawing.Icon _Icon = MyForm.EmptyIcon();
        System.Drawing.Color _BackColorShadow = System.Drawing.Color.Gray;
        bool _IsResizable = true;
        System.Drawing.Color _BorderColor = System.Drawing.Color.Gray;
        System.Drawing.Color _TextCaptionColor = System.Drawing.Color.Black;
        System.Drawing.Color _TextCaptionColorShadow = System.Drawing.Color.DimGray;
        /// <summary>
        /// Cast to byte in DrawCaptionText, where it gives the shadow outline width in pixels; zero
        /// means no shadow is drawn.
        /// </summary>
        Shadow _TextCaptionShadow = Shadow.Normal;
        System.Drawing.ContentAlignment _TextCaptionAlignment = System.Drawing.ContentAlignment.MiddleCenter;
        System.Drawing.Font _TextCaptionFont = new System.Drawing.Font("Verdana", 10, System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic);
        System.Windows.Forms.Border3DStyle _BorderStyle = System.Windows.Forms.Border3DStyle.Adjust;
        /// <summary>
        /// Cast to byte in OnPaint and multiplied by 1.6 to get the corner value passed to
        /// JdHelper.DrawRect.
        /// </summary>
        Percent _CaptionBorderRoundPercent = Percent.Percent20;
        /// <summary>
        /// Passed to both JdHelper drawing calls in OnPaint along with BackColor and
        /// BackColorShadow.
        /// </summary>
        Percent _ColorsDifferencePercent = Percent.Percent10;
        bool _ShowClientBorder = true;
        bool _ShowCaptionBorder = true;
        bool _IsMoveable = true;
        bool _ShowTooltip = true;

        /// <summary>
        /// True while the pointer is over a caption button. OnMouseMove uses it to show a tooltip
        /// once per entry rather than on every move, and to choose the hand cursor.
        /// </summary>
        protected bool OnControlBox = false;
        #endregion
        #region Properties

        /// <summary>
        /// Hidden from the designer and property grid because the layout of caption and client
        /// areas depends on this padding.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        [Browsable(false)]
        public new System.Windows.Forms.Padding Padding
        {
            get { return base.Padding; }
            set
            {
                // The incoming value is ignored: any assignment resets the padding to 7 on three
                // sides and 44 on top. The 44-pixel top is the band JdHelper turns into the
                // caption, icon and button areas.
                base.Padding = new System.Windows.Forms.Padding(7, 44, 7, 7);
                this.Invalidate();

            }
        }

        /// <summary>
        /// Hidden and locked: the setter discards the value, so the window can never regain a
        /// system border that would clash with the custom painting.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        [Browsable(false)]
        public new System.Windows.Forms.FormBorderStyle FormBorderStyle
        {
            get { return base.FormBorderStyle; }
            // Any assigned style is replaced by None.
            set { base.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None; }
        }

        #region Theme

        /// <summary>
        /// Hidden and locked on, because OnPaint repaints the whole surface each time and would
        /// flicker without buffering.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        [Browsable(false)]
        public new bool DoubleBuffered
        {
            get { return base.DoubleBuffered; }
            set { base.DoubleBuffered = true; }
        }

        /// <summary>
        /// Shown in the designer because the caption text is drawn by DrawCaptionText, not by the
        /// system; the setter invalidates so the new text is painted at once.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("Caption Text")]
        public new string Text
        {
            get { return base.Text; }
            set
            {
                base.Text = value;
                this.Invalidate();
            }
        }
        /// <summary>
        /// Setting a bitmap clears both the base icon and the Icon property (leaving _Icon null),
        /// so OnPaint then draws only the bitmap.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        internal System.Drawing.Bitmap IconImage { get { return this._IconImage; } set { this._IconImage = value; base.Icon = null; this.Icon = null; this.Invalidate(); } }
        /// <summary>
        /// Builds a blank 24x24 icon from a new bitmap's icon handle. The Icon object is taken from
        /// the handle before the bitmap is disposed at the end of the using block.
        /// </summary>
        static System.Drawing.Icon EmptyIcon()
        {
            System.Drawing.Icon i = null;
            using (System.Drawing.Bitmap b = new System.Drawing.Bitmap(24, 24))
            {
                b.MakeTransparent(System.Drawing.Color.White);
                IntPtr fileIcon = b.GetHicon();
                i = System.Drawing.Icon.FromHandle(fileIcon);
            }
            return i;
        }

        /// <summary>
        /// Keeps _Icon and base.Icon in step. OnPaint draws _Icon (through ToBitmap) only when
        /// IconImage is null and ShowIcon is true.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("Caption Icon")]
        public new System.Drawing.Icon Icon
        {
            get { return this._Icon; }
            set
            {
                this._Icon = value;
                base.Icon = value;
                this.Invalidate();
            }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("Show / Hide Icon")]
        public new bool ShowIcon
        {
            get
            {
                return base.ShowIcon;
            }
            set
            {
                base.ShowIcon = value;
                this.Invalidate();
            }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("Show / Hide MaximizeBox")]
        public new bool MaximizeBox
        {
            get { return base.MaximizeBox; }
            set
            {
                base.MaximizeBox = value;
                this.Invalidate();
            }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("Show / Hide MinimizeBox")]
        public new bool MinimizeBox
        {
            get { return base.MinimizeBox; }
            set
            {
                base.MinimizeBox = value;
                this.Invalidate();
            }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("Show / Hide ControlBox")]
        public new bool ControlBox
        {
            get { return base.ControlBox; }
            set
            {
                base.ControlBox = value;
                this.Invalidate();
            }
        }
        /// <summary>
        /// Used both as the fill of the client and caption areas in OnPaint and as the source of
        /// the caption-button glyph colour.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("Caption and Client Area Color")]
        public new System.Drawing.Color BackColor
        {
            get
            {
                return base.BackColor;
            }
            set
            {
                base.BackColor = value;
                this.Invalidate();
            }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("Caption and Client Area Color Shadow")]
        public System.Drawing.Color BackColorShadow
        {
            get
            {
                return this._BackColorShadow;
            }
            set
            {
                this._BackColorShadow = value;
                this.Invalidate();
            }
        }

        /// <summary>
        /// When true, a zero MinimumSize becomes 200 by 100 and MaximumSize is cleared. When false,
        /// both limits are pinned to the current size, so a 640 by 480 form stays 640 by 480.
        /// WndProc, OnMouseMove, OnMouseDown and OnPaint also read the flag to skip resize hit
        /// tests and the maximise button.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("I can resize the form")]
        public bool IsResizable
        {
            get { return this._IsResizable; }
            set
            {
                if (value)
                {
                    // Keeps a minimum already set by the designer. Only an empty one falls back to
                    // 200 by 100.
                    base.MinimumSize = (this.MinimumSize == System.Drawing.Size.Empty ? new System.Drawing.Size(200, 100) : this.MinimumSize);
                    base.MaximumSize = System.Drawing.Size.Empty;
                }
                else
                {
                    // Pinning both limits to the current Size locks the form at whatever size it
                    // has when the property is set.
                    base.MinimumSize = this.Size;
                    base.MaximumSize = this.Size;
                }
                this._IsResizable = value;
                this.Invalidate();
            }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("Window Color")]
        public System.Drawing.Color BorderColor
        {
            get
            {
                return this._BorderColor;
            }
            set
            {
                this._BorderColor = value;
                this.Invalidate();
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("Caption Color")]
        public System.Drawing.Color TextCaptionColor
        {
            get
            {
                return this._TextCaptionColor;
            }
            set
            {
                this._TextCaptionColor = value;
                this.Invalidate();
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("Caption Shadow Color")]
        public System.Drawing.Color TextCaptionColorShadow
        {
            get
            {
                return this._TextCaptionColorShadow;
            }
            set
            {
                this._TextCaptionColorShadow = value;
                this.Invalidate();
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("Caption Text Shadow")]
        public Shadow TextCaptionShadow
        {
            get
            {
                return this._TextCaptionShadow;
            }
            set
            {
                this._TextCaptionShadow = value;
                this.Invalidate();
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("Caption Text Alignment")]
        public System.Drawing.ContentAlignment TextCaptionAlignment
        {
            get
            {
                return this._TextCaptionAlignment;
            }
            set
            {
                this._TextCaptionAlignment = value;
                this.Invalidate();
            }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("Caption Text Font")]
        public System.Drawing.Font TextCaptionFont
        {
            get
            {
                return this._TextCaptionFont;
            }
            set
            {
                this._TextCaptionFont = value;
                this.Invalidate();
            }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("Form Border Style")]
        public System.Windows.Forms.Border3DStyle BorderStyle
        {
            get
            {
                return this._BorderStyle;
            }
            set
            {
                this._BorderStyle = value;
                this.Invalidate();
            }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("Caption Rounded Corner Percent")]
        public Percent CaptionBorderRoundPercent
        {
            get
            {
                return this._CaptionBorderRoundPercent;
            }
            set
            {
                this._CaptionBorderRoundPercent = value;
                this.Invalidate();
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("Difference Percent between BackColor and BackColorShadow")]
        public Percent ColorsDifferencePercent
        {
            get
            {
                return this._ColorsDifferencePercent;
            }
            set
            {
                this._ColorsDifferencePercent = value;
                this.Invalidate();
            }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("Show / Hide Client Area Border")]
        public bool ShowClientBorder
        {
            get
            {
                return this._ShowClientBorder;
            }
            set
            {
                this._ShowClientBorder = value;
                this.Invalidate();
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("Show / Hide Caption Area Border")]
        public bool ShowCaptionBorder
        {
            get
            {
                return this._ShowCaptionBorder;
            }
            set
            {
                this._ShowCaptionBorder = value;
                this.Invalidate();
            }
        }


        #endregion
        #region Behavior

        /// <summary>
        /// Read by WndProc: when false, caption hit tests no longer return HTCAPTION, and system
        /// move commands and caption drags are dropped.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(true)]
        [Category("JdForm")]
        [Description("I can move the form")]
        public bool IsMoveable
        {
            get
            {
                return this._IsMoveable;
            }
            set
            {
                this._IsMoveable = value;
                this.Invalidate();
            }
        }

        /// <summary>
        /// Only read in OnMouseMove; when false no tooltip is shown and OnControlBox stays false,
        /// so the cursor stays the default arrow over the buttons.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Category("JdForm")]
        [Description("Show / Hide form Tooltips")]
        public bool ShowTooltip
        {
            get
            {
                return this._ShowTooltip;
            }
            set
            {
                this._ShowTooltip = value;
                this.Invalidate();
            }
        }

        #endregion
        #endregion
        #region Tools

        /// <summary>
        /// Created in the constructor so that OnLoad and OnMouseMove always find an instance.
        /// </summary>
        protected System.Windows.Forms.ToolTip MyToolTip { get; set; }
        public MyFormDecorator Decorator { get; set; }

        #endregion

        /// <summary>
        /// Fixes the styles the custom painting depends on: redraw on resize, transparent back
        /// colours and double buffering. It then resets the caption text and back colour, drops the
        /// system border and applies the fixed padding.
        /// </summary>
        public MyForm()
        {
            this.SetStyle(System.Windows.Forms.ControlStyles.ResizeRedraw | System.Windows.Forms.ControlStyles.SupportsTransparentBackColor | System.Windows.Forms.ControlStyles.OptimizedDoubleBuffer, true);
            base.Text = string.Empty;
            base.BackColor = System.Drawing.Color.White;
            base.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            base.DoubleBuffered = true;
            // Goes through the Padding setter, so the -1 is discarded and the padding becomes 7,
            // 44, 7, 7.
            this.Padding = new System.Windows.Forms.Padding(-1);
            // Hands the blank starting icon to JdHelper.
            JdHelper.MyIcon = this.Icon;
            MyToolTip = new System.Windows.Forms.ToolTip();
        }

        /// <summary>
        /// Intercepts non-client messages so the borderless window can still be moved and resized.
        /// Caption hit tests are checked before resize hit tests, so where the two areas overlap,
        /// dragging wins.
        /// </summary>
        protected override void WndProc(ref System.Windows.Forms.Message m)
        {
            // Dropping every non-client double click stops a double click on the faked caption
            // from maximising or restoring the window.
            if (m.Msg == WM_NCLBUTTONDBLCLK) return;

            // Both paths that start a move are blocked: the system menu's Move command and a mouse
            // press on what the hit test reported as caption.
            if (!this.IsMoveable)
            {
                if (m.Msg == WM_SYSCOMMAND && m.WParam.ToInt32() == SC_MOVE) return;
                if (m.Msg == WM_NCLBUTTONDOWN && m.WParam.ToInt32() == HTCAPTION) return;
            }
            System.Drawing.Point pt;
            int HitPoint;
            if (m.Msg == WM_NCHITTEST)
            {
                // LParam holds screen coordinates as two signed 16-bit halves. The short casts
                // keep negative positions on monitors left of or above the primary one. For
                // example, 0xFFF60064 gives x = 100 and y = -10. It is read as 64 bits, since in
                // a 64-bit process such a value does not fit ToInt32.
                pt = new System.Drawing.Point((short)(m.LParam.ToInt64() & 0xFFFF), (short)(m.LParam.ToInt64() >> 16));
                //convert screen point to client coordinates.
                pt = this.PointToClient(pt);
                // Only while the form is moveable; otherwise a press in the caption area is left
                // to the resize test and then to the base handler.
                if (this.IsMoveable)
                {
                    //if the hit test is in the caption area.
                    if (JdHelper.CaptionArea(this.ClientRectangle, this.Padding).Contains(pt))
                    {
                        //fake out the WM_NCHITTEST to make we can move the form.
                        m.Result = (System.IntPtr)HTCAPTION;
                        return;
                    }
                }
                // JdHelper.IsOnResizeArea returns a hit-test code for the edge or corner under the
                // point. Any positive value is passed straight back as the message result, so the
                // system performs the resize. Zero or less falls through to the base handler.
                if (this.IsResizable)
                {
                    HitPoint = JdHelper.IsOnResizeArea(pt, this.ClientRectangle, this.Padding);
                    if (HitPoint > 0)
                    {
                        m.Result = (System.IntPtr)HitPoint;
                        return;
                    }
                }
            }
            base.WndProc(ref m);
        }
        /// <summary>
        /// Makes the tooltip appear and re-appear after only 10 ms, and shows it even when the form
        /// is not active, before letting the base raise Load and forcing a first full repaint.
        /// </summary>
        protected override void OnLoad(System.EventArgs e)
        {
            MyToolTip.IsBalloon = false;
            MyToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.None;
            MyToolTip.ToolTipTitle = string.Empty;
            MyToolTip.AutoPopDelay = 10;
            MyToolTip.InitialDelay = 10;
            MyToolTip.ReshowDelay = 10;
            MyToolTip.ShowAlways = true;
            base.OnLoad(e);
            this.Invalidate();
        }

        /// <summary>
        /// Every Invalidate of the form, including those from property setters, also invalidates
        /// each direct child control, so children repaint over the redrawn background.
        /// </summary>
        protected override void OnInvalidated(System.Windows.Forms.InvalidateEventArgs e)
        {
            base.OnInvalidated(e);
            foreach (System.Windows.Forms.Control c in this.Controls) c.Invalidate();
        }
        /// <summary>
        /// Besides the ResizeRedraw style, invalidating here also reaches the child controls
        /// through OnInvalidated.
        /// </summary>
        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            this.Invalidate();
        }
        /// <summary>
        /// Checks close, then minimise, then maximise, and takes the first area that contains the
        /// pointer. Each branch also needs ControlBox and its own box flag. A tooltip appears under
        /// the button's left edge only when the pointer has just entered a button. Leaving all
        /// buttons clears OnControlBox, so the next entry shows a tooltip again.
        /// </summary>
        protected override void OnMouseMove(System.Windows.Forms.MouseEventArgs e)
        {
            base.OnMouseMove(e);
            int X, Y;
            string label;
            // CloseArea is asked for again for the tooltip position; every call gets the same
            // rectangle because the inputs are the same.
            if (this.ControlBox && JdHelper.CloseArea(this.ClientRectangle, this.Padding).Contains(e.Location))
            {
                if (this.ShowTooltip && !this.OnControlBox)
                {
                    X = JdHelper.CloseArea(this.ClientRectangle, this.Padding).Left;
                    Y = JdHelper.CloseArea(this.ClientRectangle, this.Padding).Bottom;
                    MyToolTip.Show("Close", this, X, Y, MyForm.TTDelay);
                    this.OnControlBox = true;
                }
            }
            else if (this.ControlBox && this.MinimizeBox && JdHelper.MinimizeArea(this.ClientRectangle, this.Padding).Contains(e.Location))
            {
                if (this.ShowTooltip && !this.OnControlBox)
                {
                    X = JdHelper.MinimizeArea(this.ClientRectangle, this.Padding).Left;
                    Y = JdHelper.MinimizeArea(this.ClientRectangle, this.Padding).Bottom;
                    MyToolTip.Show("Minimize", this, X, Y, MyForm.TTDelay);
                    this.OnControlBox = true;
                }
            }
            else if (this.ControlBox && this.MaximizeBox && this.IsResizable && JdHelper.ResizeArea(this.ClientRectangle, this.Padding).Contains(e.Location))
            {
                if (this.ShowTooltip && !this.OnControlBox)
                {
                    X = JdHelper.ResizeArea(this.ClientRectangle, this.Padding).Left;
                    Y = JdHelper.ResizeArea(this.ClientRectangle, this.Padding).Bottom;
                    // The label follows the current state, so a maximised form offers Normal and
                    // any other state offers Maximize.
                    label = (this.WindowState == System.Windows.Forms.FormWindowState.Maximized ? "Normal" : "Maximize");
                    MyToolTip.Show(label, this, X, Y, MyForm.TTDelay);
                    this.OnControlBox = true;
                }
            }
            else this.OnControlBox = false;

            // The hand cursor follows OnControlBox, which is only set when a tooltip is shown.
            this.Cursor = (this.OnControlBox ? System.Windows.Forms.Cursors.Hand : System.Windows.Forms.Cursors.Default);

        }

        /// <summary>
        /// Acts on presses in the drawn buttons only while ControlBox is on. The maximise toggle
        /// and minimise use the same areas and flags that OnPaint and OnMouseMove use, so only
        /// visible buttons respond.
        /// </summary>
        protected override void OnMouseDown(System.Windows.Forms.MouseEventArgs e)
        {
            if (this.ControlBox)
            {
                // Close is requested and the method carries on; the remaining checks use other
                // areas, so they do nothing for this click.
                if (JdHelper.CloseArea(this.ClientRectangle, this.Padding).Contains(e.Location))
                    this.Close();

                bool keepState;
                // keepState is false only when the click is on the maximise area, MaximizeBox is
                // on and the form is resizable. Only then is the state toggled between Normal and
                // Maximized.
                if (this.MaximizeBox && JdHelper.ResizeArea(this.ClientRectangle, this.Padding).Contains(e.Location)) keepState = !this.IsResizable; else keepState = true;

                if (!keepState)
                {
                    if (this.WindowState == System.Windows.Forms.FormWindowState.Normal) this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
                    else this.WindowState = System.Windows.Forms.FormWindowState.Normal;
                }

                // Minimise only happens when MinimizeBox is on, matching the button that OnPaint
                // draws.
                if (this.MinimizeBox && JdHelper.MinimizeArea(this.ClientRectangle, this.Padding).Contains(e.Location))
                    if (this.WindowState != System.Windows.Forms.FormWindowState.Minimized) this.WindowState = System.Windows.Forms.FormWindowState.Minimized;
            }
            base.OnMouseDown(e);
        }
        /// <summary>
        /// The form is disposed here only when no FormClosing handler cancelled the close.
        /// </summary>
        protected override void OnFormClosing(System.Windows.Forms.FormClosingEventArgs e)
        {
            base.OnFormClosing(e);
            if (!e.Cancel) base.Dispose();
        }

        /// <summary>
        /// Paints back to front, so each later step covers the earlier ones. First the border
        /// colour over the whole surface, then the client area, caption bar, icon, buttons and
        /// caption text, and the 3D border last on the outer edge.
        /// </summary>
        protected override void OnPaint(System.Windows.Forms.PaintEventArgs e)
        {
            base.OnPaint(e);
            System.Drawing.Graphics g = e.Graphics;
            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit;
            g.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality;
            // Clearing and filling with BorderColor leaves that colour visible in the padding
            // strips around the client and caption areas.
            g.Clear(this.BorderColor);
            using (System.Drawing.SolidBrush b = new System.Drawing.SolidBrush(this.BorderColor)) g.FillRectangle(b, this.ClientRectangle);
            JdHelper.DrawRectBorder(g, JdHelper.ClientArea(this.ClientRectangle, this.Padding), this.BackColor, this.BackColorShadow, this.ColorsDifferencePercent,
                this.ShowClientBorder, true);
            // The percent enum's byte value is scaled by 1.6, so a byte value of 20 gives 32 and a
            // value of 0 gives 0.
            float m = ((byte)this.CaptionBorderRoundPercent) * 1.6f;
            JdHelper.DrawRect(g, JdHelper.TitleBar(this.ClientRectangle, this.Padding), this.BackColor, this.BackColorShadow, m, this.ShowCaptionBorder, this.ColorsDifferencePercent);
            if (this.ShowIcon)
            {
                System.Drawing.Rectangle rct = JdHelper.IconArea(this.ClientRectangle, this.Padding);
                // Shrinks the icon rectangle by 4 pixels on each side, 8 in total per dimension,
                // so the image sits inside its slot with a margin.
                rct.Inflate(-4, -4);
                // IconImage wins over Icon. The Icon is turned into a temporary bitmap that is
                // disposed right after drawing.
                if (this.IconImage != null)
                    g.DrawImage(this.IconImage, rct);
                else if (this.Icon != null)
                {
                    using (System.Drawing.Bitmap b = this.Icon.ToBitmap()) g.DrawImage(b, rct);
                }
            }
            if (this.ControlBox)
            {
                // All three button glyphs share one colour derived from BackColor, so they follow
                // the caption fill.
                System.Drawing.Color c = this.BackColor.BlackAndWhite();
                JdHelper.DrawClose(g, this.ClientRectangle, c, this.Padding);
                if (this.MaximizeBox && this.IsResizable) JdHelper.DrawResize(g, this.ClientRectangle, c, this.Padding, this.WindowState);
                if (this.MinimizeBox) JdHelper.DrawMinimize(g, this.ClientRectangle, c, this.Padding);
            }
            this.DrawCaptionText(g);
            // Drawn last so the chosen Border3DStyle edge sits on top of everything else.
            System.Windows.Forms.ControlPaint.DrawBorder3D(g, this.ClientRectangle, this.BorderStyle);
        }

        /// <summary>
        /// Lays the caption text out as a path inside the caption area, optionally outlines it with
        /// a wide shadow pen, then fills it with the caption colour.
        /// </summary>
        private void DrawCaptionText(System.Drawing.Graphics gp)
        {
            using (System.Drawing.StringFormat sf = new System.Drawing.StringFormat())
            {
                // Maps each ContentAlignment to LineAlignment (vertical) and Alignment
                // (horizontal). Near is top or left, Center is the middle, and Far is bottom or
                // right.
                switch (this.TextCaptionAlignment)
                {
                    case System.Drawing.ContentAlignment.BottomLeft:
                        sf.LineAlignment = System.Drawing.StringAlignment.Far;
                        sf.Alignment = System.Drawing.StringAlignment.Near;
                        break;
                    case System.Drawing.ContentAlignment.BottomCenter:
                        sf.LineAlignment = System.Drawing.StringAlignment.Far;
                        sf.Alignment = System.Drawing.StringAlignment.Center;
                        break;
                    case System.Drawing.ContentAlignment.BottomRight:
                        sf.LineAlignment = System.Drawing.StringAlignment.Far;
                        sf.Alignment = System.Drawing.StringAlignment.Far;
                        break;
                    case System.Drawing.ContentAlignment.MiddleLeft:
                        sf.LineAlignment = System.Drawing.StringAlignment.Center;
                        sf.Alignment = System.Drawing.StringAlignment.Near;
                        break;
                    case System.Drawing.ContentAlignment.MiddleCenter:
                        sf.LineAlignment = System.Drawing.StringAlignment.Center;
                        sf.Alignment = System.Drawing.StringAlignment.Center;
                        break;
                    case System.Drawing.ContentAlignment.MiddleRight:
                        sf.LineAlignment = System.Drawing.StringAlignment.Center;
                        sf.Alignment = System.Drawing.StringAlignment.Far;
                        break;
                    case System.Drawing.ContentAlignment.TopLeft:
                        sf.LineAlignment = System.Drawing.StringAlignment.Near;
                        sf.Alignment = System.Drawing.StringAlignment.Near;
                        break;
                    case System.Drawing.ContentAlignment.TopCenter:
                        sf.LineAlignment = System.Drawing.StringAlignment.Near;
                        sf.Alignment = System.Drawing.StringAlignment.Center;
                        break;
                    case System.Drawing.ContentAlignment.TopRight:
                        sf.LineAlignment = System.Drawing.StringAlignment.Near;
                        sf.Alignment = System.Drawing.StringAlignment.Far;
                        break;
                }
                // The Shadow enum's byte value is the outline width outside the glyph edge in
                // pixels, since the pen below is twice as wide and centred on the outline.
                byte shadowOffset = ((byte)this.TextCaptionShadow);

                using (System.Drawing.Drawing2D.GraphicsPath capPath = new System.Drawing.Drawing2D.GraphicsPath())
                {
                    capPath.AddString(this.Text,
                        this.TextCaptionFont.FontFamily,
                        (int)this.TextCaptionFont.Style,
                        this.TextCaptionFont.Size,
                        JdHelper.CaptionArea(this.ClientRectangle, this.Padding),
                        sf);

                    // No shadow when its colour equals the text colour or the width is zero, since
                    // it would not be visible.
                    if (this.TextCaptionColorShadow != this.TextCaptionColor && shadowOffset > 0)
                    {
                        // With a width of 2 the pen is 4 pixels wide and centred on the outline,
                        // so 2 pixels show beyond each glyph edge. Round joins avoid spikes at
                        // sharp corners.
                        using (System.Drawing.Pen pp = new System.Drawing.Pen(this.TextCaptionColorShadow, 2 * (shadowOffset)))
                        {
                            pp.Alignment = System.Drawing.Drawing2D.PenAlignment.Center;
                            pp.LineJoin = System.Drawing.Drawing2D.LineJoin.Round;
                            gp.DrawPath(pp, capPath);
                        }
                    }
                    // The fill is drawn after the shadow so it covers the inner half of the shadow
                    // stroke and leaves only the outer rim visible.
                    using (System.Drawing.SolidBrush b = new System.Drawing.SolidBrush(this.TextCaptionColor)) gp.FillPath(b, capPath);
                }
            }
        }
    }
}
