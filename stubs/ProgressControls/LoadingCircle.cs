// Stand-in for the third-party control CPRGB.LoadingCircle: a ring of spokes, the brightest in Color,
// the others fading, that turns one spoke every RotationSpeed milliseconds while Active.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace CPRGB
{
    public class LoadingCircle : Control
    {
        public enum StylePresets
        {
            Custom,
            IE7,
        }

        readonly Timer timer = new Timer();
        int lead;
        Color color = Color.DarkGray;
        int innerRadius = 8, outerRadius = 10, spokes = 12, thickness = 2;
        StylePresets preset;

        public LoadingCircle()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.SupportsTransparentBackColor | ControlStyles.UserPaint, true);
            timer.Interval = 100;
            timer.Tick += delegate { lead = (lead + 1) % spokes; Invalidate(); };
        }

        public bool Active
        {
            get { return timer.Enabled; }
            set { timer.Enabled = value; Invalidate(); }
        }

        public Color Color { get { return color; } set { color = value; Invalidate(); } }
        public int InnerCircleRadius { get { return innerRadius; } set { innerRadius = value; Invalidate(); } }
        public int OuterCircleRadius { get { return outerRadius; } set { outerRadius = value; Invalidate(); } }
        public int NumberSpoke { get { return spokes; } set { spokes = Math.Max(1, value); lead %= spokes; Invalidate(); } }
        public int SpokeThickness { get { return thickness; } set { thickness = value; Invalidate(); } }

        /// <summary>Milliseconds between two steps of the turn.</summary>
        public int RotationSpeed { get { return timer.Interval; } set { timer.Interval = Math.Max(1, value); } }

        /// <summary>IE7 sets a ring of 24 short, thick spokes.</summary>
        public StylePresets StylePreset
        {
            get { return preset; }
            set
            {
                preset = value;
                if (value == StylePresets.IE7)
                {
                    InnerCircleRadius = 8;
                    OuterCircleRadius = 9;
                    NumberSpoke = 24;
                    SpokeThickness = 4;
                }
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
            PointF centre = new PointF(Width / 2f, Height / 2f);
            for (int i = 0; i < spokes; i++)
            {
                // The lead spoke is full colour; each one behind it is fainter.
                int behind = (lead - i + spokes) % spokes;
                double angle = 2 * Math.PI * i / spokes;
                using (Pen pen = new Pen(Color.FromArgb(255 - 200 * behind / spokes, color), thickness))
                {
                    pen.StartCap = pen.EndCap = LineCap.Round;
                    e.Graphics.DrawLine(pen,
                        centre.X + (float)(innerRadius * Math.Cos(angle)), centre.Y + (float)(innerRadius * Math.Sin(angle)),
                        centre.X + (float)(outerRadius * Math.Cos(angle)), centre.Y + (float)(outerRadius * Math.Sin(angle)));
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) timer.Dispose();
            base.Dispose(disposing);
        }
    }
}
