// Stand-in for the maker's control library (Renvaren.Controls.CommonControls): a toolbar that draws
// its items' images in a row over its background and selects the item that is clicked.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Renvaren.Controls.CommonControls
{
    public enum Alignment
    {
        TopCenter,
        BottomLeft
    }

    public class ToolbarItem
    {
        public string Name { get; set; }
        public Color BackColor { get; set; }
        public Color ForeColor { get; set; }
        public Color FocusedColor { get; set; }
        public Font Font { get; set; }
        public Size CustomSize { get; set; }
        public Bitmap ImageDefault { get; set; }
        public Bitmap ImagePressed { get; set; }
        public Alignment TextAlignment { get; set; }
    }

    public class ToolbarControl : Control
    {
        private List<ToolbarItem> m_items = new List<ToolbarItem>();
        private int m_selectedIndex = -1;

        public ToolbarControl()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
        }

        /// <summary>
        /// Raised when SelectedIndex takes a new value.
        /// </summary>
        public event EventHandler SelectionChanged;

        /// <summary>
        /// Raised when an item is clicked.
        /// </summary>
        public event EventHandler ItemEntered;

        public List<ToolbarItem> Items { get { return m_items; } }
        public Bitmap BmpArrowNext { get; set; }
        public Bitmap BmpArrowPrevious { get; set; }
        public Alignment ItemsAlignment { get; set; }
        public bool StretchBackgroundImage { get; set; }

        /// <summary>
        /// The selected item, -1 for none.
        /// </summary>
        public int SelectedIndex
        {
            get { return m_selectedIndex; }
            set
            {
                if (value == m_selectedIndex)
                    return;
                m_selectedIndex = value;
                Invalidate();
                if (SelectionChanged != null)
                    SelectionChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// The place of item index: its own size, else its image's width, else a square.
        /// </summary>
        private Rectangle ItemBounds(int index)
        {
            int left = 0;
            for (int i = 0; ; i++)
            {
                ToolbarItem item = m_items[i];
                int width = item.CustomSize.Width > 0 ? item.CustomSize.Width : (item.ImageDefault != null ? item.ImageDefault.Width : Height);
                if (i == index)
                    return new Rectangle(left, 0, width, Height);
                left += width;
            }
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (!Enabled)
                return;
            for (int i = 0; i < m_items.Count; i++)
            {
                if (ItemBounds(i).Contains(e.Location))
                {
                    SelectedIndex = i;
                    if (ItemEntered != null)
                        ItemEntered(this, EventArgs.Empty);
                    return;
                }
            }
        }


        protected override void OnPaint(PaintEventArgs e)
        {
            if (BackgroundImage != null && StretchBackgroundImage)
                e.Graphics.DrawImage(BackgroundImage, ClientRectangle);
            for (int i = 0; i < m_items.Count; i++)
            {
                Bitmap image = (i == m_selectedIndex && m_items[i].ImagePressed != null) ? m_items[i].ImagePressed : m_items[i].ImageDefault;
                if (image != null)
                    e.Graphics.DrawImage(image, ItemBounds(i));
            }
            base.OnPaint(e);
        }
    }
}
