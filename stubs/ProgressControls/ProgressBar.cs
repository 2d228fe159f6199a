// Stand-in for the third-party control PRGB.ProgressBar: a bar filled Value percent of its width with
// a gradient from StartColor to EndColor over BackgroundColor.
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace PRGB
{
    public class ProgressBar : Control
    {
        int value;
        Color background = Color.White, start = Color.Gray, end = Color.Gray;

        public ProgressBar()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.SupportsTransparentBackColor | ControlStyles.UserPaint, true);
        }

        /// <summary>The filled share, 0 to 100.</summary>
        public int Value { get { return value; } set { this.value = System.Math.Max(0, System.Math.Min(100, value)); Invalidate(); } }

        public Color BackgroundColor { get { return background; } set { background = value; Invalidate(); } }
        public Color StartColor { get { return start; } set { start = value; Invalidate(); } }
        public Color EndColor { get { return end; } set { end = value; Invalidate(); } }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            using (SolidBrush back = new SolidBrush(background))
                e.Graphics.FillRectangle(back, ClientRectangle);
            int filled = Width * value / 100;
            if (filled <= 0 || Height <= 0) return;
            using (LinearGradientBrush bar = new LinearGradientBrush(new Rectangle(0, 0, filled, Height), start, end, LinearGradientMode.Horizontal))
                e.Graphics.FillRectangle(bar, 0, 0, filled, Height);
        }
    }
}
