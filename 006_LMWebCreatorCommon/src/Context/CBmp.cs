using System;
using System.Drawing;
using System.Drawing.Imaging;

namespace LMWebCreatorCommon.Context.Pages
{
    /// <summary>A bitmap owned by the program: loaded from a file or made blank, drawn on, saved.</summary>
    public class CBmp : IDisposable
    {
        private Bitmap m_bmp;

        /// <summary>Loads the file without keeping it open.</summary>
        public CBmp(string filename)
        {
            using (var img = Image.FromFile(filename))
                m_bmp = new Bitmap(img);
        }

        public CBmp(int w, int h, PixelFormat format)
        {
            m_bmp = new Bitmap(w, h, format);
        }

        public Bitmap GetCopyBitmap() => new Bitmap(m_bmp);

        public Graphics GetGraphics() => Graphics.FromImage(m_bmp);

        public void Export(string filename, ImageFormat format) => m_bmp.Save(filename, format);

        public void Clear()
        {
            m_bmp?.Dispose();
            m_bmp = null;
        }

        public void Dispose() => Clear();
    }
}
