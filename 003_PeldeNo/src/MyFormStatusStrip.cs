/*
 * A StatusStrip drawn by MyFormRenderer with no sizing grip, left padding 6 and margin -1, plus a
 * byte enum of button kinds.
 */
#region

using System.Windows.Forms;

#endregion

namespace PeldeNo
{
    public class MyFormStatusStrip : StatusStrip
    {
        public MyFormStatusStrip()
        {
            Renderer = new MyFormRenderer();
            SizingGrip = false;
            Padding = new Padding(6, 0, 0, 0);
            Margin = new Padding(-1);
        }
    }

    internal enum ButtonsType : byte
    {
        None,
        Minimize,
        Resize,
        Close
    }
}
