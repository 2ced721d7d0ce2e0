/*
 * A ComboBox that draws each entry itself, as an image from its ImageList followed by text. The
 * constructor turns on fixed owner drawing so that OnDrawItem runs for every entry. ImageComboItem
 * entries supply the image index and the text, and any other object is drawn as plain text. The
 * text always starts one image width from the left edge, so rows with and without an image line
 * up.
 */
using System.Windows.Forms;
using System.Drawing;
using System.Windows.Forms.Calendar;

namespace System.Windows.Forms
{
    public class ImagedCombo : ComboBox
    {
        public ImagedCombo()
        {
            this.DrawMode = DrawMode.OwnerDrawFixed;
        }
        public ImageList lstImages = new ImageList();
        public ImageList ImageList
        {
            get
            {
                return lstImages;
            }
            set
            {
                lstImages = value;
            }
        }

        /// <summary>
        /// Background and focus rectangle are drawn first so that the image and text paint over
        /// them. A negative index has no entry to draw, so the control's Text is shown instead.
        /// </summary>
        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            e.DrawFocusRectangle();

            if (e.Index < 0)
            {
                e.Graphics.DrawString(this.Text, e.Font,
                new SolidBrush(e.ForeColor), e.Bounds.Left + lstImages.ImageSize.Width, e.Bounds.Top);
            }
            else
            {
                // Draws the image and the text
                if (Items[e.Index]. GetType() == typeof(ImageComboItem))
                {
                    // Reached only when the runtime type is exactly ImageComboItem; a subclass
                    // falls through to the ToString branch.
                    ImageComboItem imgCmbItm = (ImageComboItem)Items[e.Index];
                    // An ImageIndex of -1 means no image is drawn, but the text keeps the same
                    // offset.
                    if (imgCmbItm.ImageIndex != -1)
                    {
                        this.ImageList.Draw(e.Graphics,
                          e.Bounds.Left, e.Bounds.Top, imgCmbItm.ImageIndex);

                        e.Graphics.DrawString(imgCmbItm.ApptColorText, e.Font,
                          new SolidBrush(e.ForeColor), e.Bounds.Left + lstImages.ImageSize.Width, e.Bounds.Top);
                    }
                    else
                    {
                        e.Graphics.DrawString(imgCmbItm.ApptColorText, e.Font,
                          new SolidBrush(e.ForeColor), e.Bounds.Left + lstImages.ImageSize.Width, e.Bounds.Top);
                    }
                }
                else
                {
                    // This else is here to handle the ability to check if a ComboBox contains a string as an Item.
                    // Just does a simple DrawString and ignores the image drawing.
                    e.Graphics.DrawString(Items[e.Index].ToString(), e.Font,
                      new SolidBrush(e.ForeColor), e.Bounds.Left + lstImages.ImageSize.Width, e.Bounds.Top);
                }

            }
            // Raises the DrawItem event after the custom drawing, so any handlers paint on top of
            // it.
            base.OnDrawItem(e);
        }
    }
}
