// Stand-in for the iTextSharp.text names that SwfToPdfConverter (007) calls, and no more: each hands its work on to
// the served package iTextSharp.LGPLv2.Core (extern alias "core"), which has the same classes in the same namespaces.
extern alias core;

using System.Drawing.Imaging;
using System.IO;
using CoreText = core::iTextSharp.text;

namespace iTextSharp.text
{
    public class Rectangle
    {
        internal readonly CoreText.Rectangle Core;

        public Rectangle(float urx, float ury)
        {
            Core = new CoreText.Rectangle(urx, ury);
        }

        public Rectangle(float llx, float lly, float urx, float ury)
        {
            Core = new CoreText.Rectangle(llx, lly, urx, ury);
        }
    }

    public class Document
    {
        internal readonly CoreText.Document Core;

        public Document(Rectangle pageSize)
        {
            Core = new CoreText.Document(pageSize.Core);
        }

        public void Open()
        {
            Core.Open();
        }

        public void Close()
        {
            Core.Close();
        }
    }

    /// <summary>
    /// Only WHITE is offered here, and no color can be built from its components, unlike
    /// iTextSharp's Color, whose constructors are public.
    /// </summary>
    public class Color
    {
        public static readonly Color WHITE = new Color(System.Drawing.Color.White);

        internal readonly System.Drawing.Color Value;

        Color(System.Drawing.Color value)
        {
            Value = value;
        }
    }

    public class Image
    {
        internal readonly CoreText.Image Core;

        Image(CoreText.Image core)
        {
            Core = core;
        }

        // The image as PNG, its transparent pixels laid over color.
        public static Image GetInstance(System.Drawing.Image image, Color color)
        {
            using (var flat = new System.Drawing.Bitmap(image.Width, image.Height, PixelFormat.Format24bppRgb))
            using (var png = new MemoryStream())
            {
                using (var graphics = System.Drawing.Graphics.FromImage(flat))
                {
                    graphics.Clear(color.Value);
                    graphics.DrawImage(image, 0, 0, image.Width, image.Height);
                }
                flat.Save(png, ImageFormat.Png);
                return new Image(CoreText.Image.GetInstance(png.ToArray()));
            }
        }

        public void SetAbsolutePosition(float absoluteX, float absoluteY)
        {
            Core.SetAbsolutePosition(absoluteX, absoluteY);
        }
    }
}
