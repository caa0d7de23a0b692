// Stand-in for the maker's control library (Renvaren.Controls.OutlookControls): an image button
// that draws its back colour, its image and a border, and raises Click when clicked. The other
// designer properties are kept values.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Renvaren.Controls.OutlookControls
{
    public enum FillDirection
    {
        TopToBottom,
        Vertical
    }

    public class GradientColor
    {
        private Color m_startColor;
        private Color m_endColor;
        private FillDirection m_direction;

        public GradientColor(Color startColor, Color endColor, FillDirection direction)
        {
            m_startColor = startColor;
            m_endColor = endColor;
            m_direction = direction;
        }
    }

    public class ImageButton : Control, ISupportInitialize
    {
        public enum ButtonType
        {
            ImageAndText,
            RoundedRectangle
        }

        private Image m_imageDefault;
        private bool m_bPressed;

        public ImageButton()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
        }

        public Color BorderColor { get; set; }
        public bool BorderEnabled { get; set; }
        public ButtonType ButtonStyle { get; set; }
        public bool Checked { get; set; }
        public Color FocusedBackColor { get; set; }
        public Color FocusedColor { get; set; }
        public GradientColor GradientColors { get; set; }
        public GradientColor GradientColorsPressed { get; set; }
        public Size MaxStretchImageSize { get; set; }
        public Color PressedBackColor { get; set; }
        public Color PressedBorderColor { get; set; }
        public bool StretchImage { get; set; }
        public Point TextLocation { get; set; }
        public Size VistaButtonInflate { get; set; }

        public Image ImageDefault
        {
            get { return m_imageDefault; }
            set
            {
                m_imageDefault = value;
                Invalidate();
            }
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
            Invalidate();
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            m_bPressed = true;
            Invalidate();
            base.OnMouseDown(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            m_bPressed = false;
            Invalidate();
            base.OnMouseUp(e);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Color back = m_bPressed ? PressedBackColor : (Focused ? FocusedBackColor : BackColor);
            if (back.A > 0)
            {
                using (SolidBrush brush = new SolidBrush(back))
                    e.Graphics.FillRectangle(brush, ClientRectangle);
            }
            if (m_imageDefault != null)
            {
                if (StretchImage)
                    e.Graphics.DrawImage(m_imageDefault, ClientRectangle);
                else
                    e.Graphics.DrawImage(m_imageDefault, (Width - m_imageDefault.Width) / 2, (Height - m_imageDefault.Height) / 2, m_imageDefault.Width, m_imageDefault.Height);
            }
            if (BorderEnabled)
            {
                using (Pen pen = new Pen(m_bPressed ? PressedBorderColor : BorderColor))
                    e.Graphics.DrawRectangle(pen, 0, 0, Width - 1, Height - 1);
            }
            base.OnPaint(e);
        }
    }
}
