/*
 * Draws a second image inside the label at the ImageAlign2 position, which defaults to MiddleLeft.
 * Setting Image2 widens the left padding by the image width plus four pixels, so the label's own
 * text starts to the right of the image.
 */
using System.Windows.Forms;
using System.Drawing;

namespace LanraFen
{
    class ImageLabel:Label
    {
        private Image _image2;

        public ImageLabel()
        {

            ImageAlign2 = System.Drawing.ContentAlignment.MiddleLeft;
        }

        public System.Drawing.ContentAlignment ImageAlign2 { get; set; }

        public Image Image2
        {
            get { return _image2; }
            set
            {

                // The old image's width and gap are taken off first, so swapping one image for
                // another leaves only the new offset in the padding.
                if (_image2 != null)
                    this.Padding = new Padding(this.Padding.Left - 4 - _image2.Width, this.Padding.Top, this.Padding.Right, this.Padding.Bottom);
                if (value != null)
                    this.Padding = new Padding(this.Padding.Left + 4 + value.Width, this.Padding.Top, this.Padding.Right, this.Padding.Bottom);

                _image2 = value;
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            if (Image2 != null)
            {
                Rectangle r = CalcImageRenderBounds(Image2, this.ClientRectangle, ImageAlign2);
                e.Graphics.DrawImage(Image2, r);
            }
            base.OnPaint(e);
        }
    }
}
