/*
 * Draws a round gauge in a Windows Forms control and points its needle at a numeric value. Setting
 * Speed caps the value, turns it into a rotation angle and invalidates the control. The Paint
 * handler then redraws the dial, tick marks, caption, needle and hub from that stored angle. The
 * constructor turns on double buffering and resize redraw, so repaints are buffered and resizing
 * repaints the whole gauge.
 */
namespace speed {
    using System.Drawing;
    using System.ComponentModel;
    using System.Windows.Forms;

    public class SpeedControl : System.Windows.Forms.UserControl
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components;
        private double   speed = 0;
        /// <summary>
        /// Starts at 225 degrees, the needle angle for a speed of 0, which lines up with the first
        /// tick mark.
        /// </summary>
        private double   angle = 225;

        public SpeedControl()
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();

            // These styles let the Paint handler draw the whole control itself, off screen, and
            // repaint it on every resize.
            this.SetStyle( ControlStyles.UserPaint, true );
            this.SetStyle( ControlStyles.AllPaintingInWmPaint, true );
            this.SetStyle( ControlStyles.DoubleBuffer, true );
            this.SetStyle( ControlStyles.ResizeRedraw, true );
        }

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // SpeedControl
            // 
            this.BackColor = System.Drawing.Color.Black;
            this.Name = "SpeedControl";
            this.Size = new System.Drawing.Size(238, 209);
            this.Paint += new System.Windows.Forms.PaintEventHandler(this.UserControl1_Paint);
            this.ResumeLayout(false);

        }
        #endregion

        private void UserControl1_Paint(object sender, System.Windows.Forms.PaintEventArgs e) {
            Graphics gfx = e.Graphics;
            gfx.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;
            Font bigFont = new Font("Microsoft Sans Serif", 8, FontStyle.Italic);
            Font smallFont = new Font("Arial", 8, FontStyle.Regular);
            // The origin moves to the centre, but the dial's radius comes from Height alone, so
            // the gauge stays round at any width.
            gfx.TranslateTransform(this.Width / 2, this.Height / 2);
            gfx.FillEllipse(Brushes.Black, -1*this.Height/2, -1*this.Height/2, this.Height, this.Height);
            gfx.DrawString("SQL SPY ", bigFont, Brushes.DeepSkyBlue, -25, -1*this.Height/4);
            // Ticks start at 225 degrees and step 5 degrees each, so the 55 ticks span 270
            // degrees.
            gfx.RotateTransform(225);
            // Each tick is filled green, then painted over in yellow from i = 27 and in red from i
            // = 36, so the last colour drawn shows.
            for(int i = 0; i < 55; i++) {
                gfx.FillRectangle(Brushes.Green, -2, (this.Height/2 - 2) * -1, 3, 15);
                if(i > 26)
                    gfx.FillRectangle(Brushes.Yellow, -2, (this.Height/2 - 2) * -1, 3, 15);
                if(i > 35)
                    gfx.FillRectangle(Brushes.Red, -2, (this.Height/2 - 2) * -1, 3, 15);
                gfx.RotateTransform(5);
                }
            // Each part is drawn from a fresh transform centred on the control, so the tick
            // rotations don't carry over to the needle.
            gfx.ResetTransform();
            // Draw the needle
            gfx.TranslateTransform(this.Width / 2, this.Height / 2);
            gfx.RotateTransform((float)(angle ));
            Pen penNeedle = new Pen(Color.SteelBlue, 6);
            penNeedle.EndCap = System.Drawing.Drawing2D.LineCap.ArrowAnchor;
            penNeedle.StartCap = System.Drawing.Drawing2D.LineCap.RoundAnchor;
            gfx.DrawLine(penNeedle, 0, 0, 0, -1*(this.Height / 2.75F) );
            gfx.ResetTransform();

            gfx.TranslateTransform(this.Width / 2, this.Height / 2);
            gfx.FillEllipse(Brushes.Black,   -6, -9, 14, 14);
            gfx.FillEllipse(Brushes.Lime, -7, -7,  14, 14);

            penNeedle.Width = 4;
            penNeedle.Color = Color.Black;
            penNeedle.EndCap = System.Drawing.Drawing2D.LineCap.Round;
            penNeedle.StartCap = System.Drawing.Drawing2D.LineCap.Flat;
            penNeedle.Color = Color.Black;
            // The pen and both fonts are created on each paint, so they are disposed here.
            penNeedle.Dispose();
            bigFont.Dispose();
            smallFont.Dispose();
        }

        public double Speed {
            get { return this.speed; }
            set {
                if(value > 131) value = 131;
                this.speed = value;
                // Each speed unit turns the needle 2.25 degrees from 225; for example, a speed of
                // 40 gives 315, the angle of tick 18.
                this.angle = value * 2.25 + 225;
                // Invalidate queues a repaint, which moves the needle to the new angle.
                this.Invalidate();
            }

        }
    }
}
