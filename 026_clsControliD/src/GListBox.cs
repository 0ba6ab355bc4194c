using System.Drawing;
using System.Windows.Forms;

namespace clsControliD
{
    /// <summary>
    /// One row of a GListBox: its text and the index of its image in the list box's ImageList.
    /// </summary>
    public class GListBoxItem
    {
        public GListBoxItem(string text, int imageIndex)
        {
            Text = text;
            ImageIndex = imageIndex;
        }

        public string Text { get; set; }
        public int ImageIndex { get; set; }

        public override string ToString()
        {
            return Text;
        }
    }

    /// <summary>
    /// Owner-drawn list box that shows each GListBoxItem with its image from ImageList.
    /// </summary>
    public class GListBox : ListBox
    {
        public ImageList ImageList { get; set; }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            e.DrawFocusRectangle();
            if (e.Index >= 0)
            {
                GListBoxItem item = Items[e.Index] as GListBoxItem;
                int x = e.Bounds.Left;
                if (item != null && ImageList != null && item.ImageIndex >= 0 && item.ImageIndex < ImageList.Images.Count)
                {
                    ImageList.Draw(e.Graphics, x, e.Bounds.Top, item.ImageIndex);
                    x += ImageList.ImageSize.Width;
                }
                using (Brush brush = new SolidBrush(e.ForeColor))
                {
                    e.Graphics.DrawString(Items[e.Index].ToString(), e.Font, brush, x, e.Bounds.Top);
                }
            }
            base.OnDrawItem(e);
        }
    }
}
