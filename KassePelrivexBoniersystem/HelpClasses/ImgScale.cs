/*
 * Scales an image to a target width while keeping its aspect ratio, and draws it with bicubic
 * interpolation onto a new bitmap that the caller owns.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace KassePelrivexBoniersystem.HelpClasses
{
    public static class ImgScale
    {
        private static Bitmap ResizePicByWidth(Image sourceImage, double newWidth)
        {
            // For example, scaling 800x600 to width 400 gives a ratio of 0.5 and a height of 300,
            // and the int casts below truncate any fraction.
            double ratio = newWidth / sourceImage.Width;
            double heightOfImg = ratio * sourceImage.Height;

            var bmp = new Bitmap((int)newWidth, (int)heightOfImg);
            using (Graphics graphic = Graphics.FromImage(bmp))
            {
                graphic.InterpolationMode = InterpolationMode.HighQualityBicubic;
                graphic.DrawImage(sourceImage, new Rectangle(0, 0, (int)newWidth, (int)heightOfImg));
            }
            return bmp;
        }
    }
}
