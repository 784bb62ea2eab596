/*
 * Holds thumbnail settings and renders a scaled copy of a bitmap from them. Each setter validates
 * its input, stores it and raises Changed even when the value is unchanged. CreateThumbnail clips
 * the crop to the image, adds padding to get a basis size, derives the output size from ThumbSize
 * and FitMode, then draws onto a background-filled bitmap under a scale transform. The caller owns
 * the returned bitmap.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using Syteren.HtmlCaptureNet;

internal sealed class ThumbnailOptions
{
    /// <summary>
    /// A zero width or height means no target size, so the padded basis size is used as is.
    /// </summary>
    private Size thumbSize = Size.Empty;
    private ThumbFitMode fitMode = ThumbFitMode.FitToPage;
    /// <summary>
    /// An empty crop, or one that misses the image, makes CreateThumbnail draw the whole source.
    /// </summary>
    private Rectangle crop = Rectangle.Empty;
    private Margin padding = Margin.Empty;
    private Color background = Color.White;
    private InterpolationMode interpolation = InterpolationMode.HighQualityBicubic;

    public event EventHandler Changed;

    public Size ThumbSize
    {
        get
        {
            return thumbSize;
        }
        set
        {
            if (value.Width < 0 || value.Width > 10000)
                throw new ArgumentOutOfRangeException("size.Width", "{0} must be between 0 and 10,000");
            if (value.Height < 0 || value.Height > 10000)
                throw new ArgumentOutOfRangeException("size.Height", "{0} must be between 0 and 10,000");

            thumbSize = value;
            OnChanged(EventArgs.Empty);
        }
    }

    public ThumbFitMode FitMode
    {
        get
        {
            return fitMode;
        }
        set
        {
            // Only the integer values 0 through 5 are accepted, and a mode that matches no case
            // below leaves the target size as given.
            if ((int)value < 0 || (int)value > 5)
                throw new ArgumentOutOfRangeException("fitMode");

            fitMode = value;
            OnChanged(EventArgs.Empty);
        }
    }

    public Rectangle Crop
    {
        get
        {
            return crop;
        }
        set
        {
            if (value.Left < 0 || value.Top < 0 || value.Width < 0 || value.Height < 0)
                throw new ArgumentException("Invalid clipping rectangle.");

            crop = value;
            OnChanged(EventArgs.Empty);
        }
    }

    public Margin Padding
    {
        get
        {
            return padding;
        }
        set
        {
            if (value.Left < 0 || value.Top < 0 || value.Right < 0 || value.Bottom < 0)
                throw new ArgumentException("Invalid padding value.");

            padding = value;
            OnChanged(EventArgs.Empty);
        }
    }

    public Color Background
    {
        get
        {
            return background;
        }
        set
        {
            background = value;
            OnChanged(EventArgs.Empty);
        }
    }

    public InterpolationMode Interpolation
    {
        get
        {
            return interpolation;
        }
        set
        {
            interpolation = value;
            OnChanged(EventArgs.Empty);
        }
    }

    public Bitmap CreateThumbnail(Bitmap sourceImage)
    {
        Size self = thumbSize;
        Rectangle self2 = crop;
        
        int startX = 0;
        int startY = 0;
        
        // Clips the crop to the source bounds; for example, crop (50,50,200,200) on a 100x100
        // image gives (50,50,50,50).
        Rectangle rectangle = Rectangle.Intersect(self2, new Rectangle(startX, startY, startX + sourceImage.Width, startY + sourceImage.Height));

        Margin self3 = padding;
        // Padding surrounds the content, so 100x80 content with padding 10 on every side gives a
        // 120x100 basis.
        Size size = ((rectangle.Width > 0 && rectangle.Height > 0) ? rectangle.Size : sourceImage.Size);
        Size size2 = size;
        size2.Width += self3.Left + self3.Right;
        size2.Height += self3.Top + self3.Bottom;
        if (self.Width <= 0 || self.Height <= 0)
        {
            // Not specified - Use natural size of bitmap
            self = size2;
        }
        else
        {
            switch (fitMode)
            {
                case ThumbFitMode.FitToPage:
                {
                    // Fit entire image within given size
                    if (size2.Height * self.Width / self.Height > size2.Width)
                    {
                        self.Width = size2.Width * self.Height / size2.Height;
                    }
                    else
                    {
                        // Example: a 120x100 basis into 60x60 fails the test because 100*60/60 =
                        // 100 is not greater than 120, so the height becomes 100*60/120 = 50 and
                        // the output is 60x50.
                        self.Height = size2.Height * self.Width / size2.Width;
                    }
                    break;
                }
                case ThumbFitMode.FitToWidth:
                {
                    // Fit to width - scale up or down uniformly                        
                    long num = (self.Width * (long)size2.Height) / size2.Width;
                    // The long product avoids int overflow before the division.
                    self.Height = (int)num;
                    break;
                }
                case ThumbFitMode.FitToWidthCrop:
                {
                    // Fit to width, crop height if necessary                        
                    long num2 = (self.Width * (long)size2.Height) / size2.Width;
                    long num3 = num2;
                    long num4 = self.Height;
                    // Keeps the smaller of the requested and proportional heights; the uniform
                    // width scale used below then cuts any excess off at the bottom.
                    long height = ((!(num4 >= num3)) ? num4 : num3);
                    self.Height = (int)height;
                    break;
                }
                case ThumbFitMode.FitToHeight:
                {
                    // Fit to height - scale up or down uniformly                        
                    long num5 = (size2.Width * (long)self.Height) / size2.Height;
                    self.Width = (int)num5;
                    break;
                }
                case ThumbFitMode.FitToHeightCrop:
                {
                    // Fit to height, crop width if necessary                        
                    long num6 = (size2.Width * (long)self.Height) / size2.Height;
                    long num7 = num6;
                    long num8 = self.Width;
                    // Keeps the smaller width, so the excess is cut off at the right.
                    long width = ((!(num8 >= num7)) ? num8 : num7);
                    self.Width = (int)width;
                    break;
                }
            }
        }
        
        Bitmap bitmap = new Bitmap(self.Width, self.Height);
        using (Graphics graphics = Graphics.FromImage(bitmap))
        {
            graphics.InterpolationMode = interpolation;
            graphics.Clear(background);
            float num9 = (float)self.Width / (float)size2.Width;
            float num10 = (float)self.Height / (float)size2.Height;
            // The crop modes scale both axes by one factor to keep the aspect ratio. Other modes
            // stretch each axis to fill the output exactly.
            if (fitMode == ThumbFitMode.FitToWidthCrop)
            {
                graphics.ScaleTransform(num9, num9);
            }
            else if (fitMode == ThumbFitMode.FitToHeightCrop)
            {
                graphics.ScaleTransform(num10, num10);
            }
            else
            {
                graphics.ScaleTransform(num9, num10);
            }
            if (rectangle.Width > 0 && rectangle.Height > 0)
            {
                // Padding offsets are in basis units and get scaled along with the image.
                graphics.DrawImage(sourceImage, self3.Left, self3.Top, rectangle, GraphicsUnit.Pixel);
            }
            else
            {
                graphics.DrawImage(sourceImage, self3.Left, self3.Top);
            }
        }
        return bitmap;
    }

    private void OnChanged(EventArgs e)
    {
        if (Changed != null)
        {
            Changed(this, e);
        }
    }
}
