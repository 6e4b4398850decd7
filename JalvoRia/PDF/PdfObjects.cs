using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using JalvoRia.VBReport;
using PdfSharp.Drawing;

namespace JalvoRia.PDF.Objects
{
  /// <summary>
  /// One image of a PDF document. The same image bytes give the same object, so an image drawn on
  /// many pages is embedded once. EmbedFormat chooses JPEG or lossless; TransparentImage is true when
  /// the image has an alpha channel that is kept (a soft mask in the PDF).
  /// </summary>
  public class ImageObject
  {
    public enum ImageType
    {
      Auto = 0,
      Jpeg,
      Png
    }

    private readonly byte[] data;
    private readonly Type dataType;
    private readonly bool disableTransparent;
    private bool transparentImage;
    private bool hasMask;
    private ImageType embedFormat = ImageType.Auto;
    private XImage xImage;
    private ImageType xImageFormat;

    internal ImageObject(ImageBinary img, bool disableTransparent)
    {
      data = img.Data;
      dataType = img.Type;
      this.disableTransparent = disableTransparent;
      if (!disableTransparent)
      {
        Image im = img.ReadImage();
        transparentImage = im != null && (Image.IsAlphaPixelFormat(im.PixelFormat) || (im.Flags & (int)ImageFlags.HasAlpha) != 0);
        img.CloseImage();
      }
    }

    public ImageType EmbedFormat
    {
      get { return embedFormat; }
      set { embedFormat = value; }
    }

    public bool TransparentImage
    {
      get { return transparentImage; }
    }

    internal bool HasMask
    {
      get { return hasMask; }
      set { hasMask = value; }
    }

    internal int Quality { get; set; } = 90;

    internal byte[] Data
    {
      get { return data; }
    }

    /// <summary>The image as PDFsharp draws it, made once per embed format.</summary>
    internal XImage GetXImage()
    {
      if (xImage != null && xImageFormat == embedFormat)
        return xImage;
      bool isJpeg = data.Length > 2 && data[0] == 0xFF && data[1] == 0xD8;
      byte[] bytes;
      if (isJpeg && embedFormat != ImageType.Png)
      {
        bytes = data;
      }
      else
      {
        using (var ms = new MemoryStream(data))
        using (Image src = dataType == typeof(Metafile) ? new Metafile(ms) : Image.FromStream(ms))
        using (var bmp = new Bitmap(Math.Max(1, src.Width), Math.Max(1, src.Height), PixelFormat.Format32bppArgb))
        {
          using (var g = System.Drawing.Graphics.FromImage(bmp))
          {
            // Without a kept alpha channel the image is laid on white, as a printed page shows it.
            if (!(transparentImage && hasMask))
              g.Clear(Color.White);
            g.DrawImage(src, 0, 0, bmp.Width, bmp.Height);
          }
          var os = new MemoryStream();
          if (embedFormat == ImageType.Jpeg && !(transparentImage && hasMask))
          {
            ImageCodecInfo codec = Array.Find(ImageCodecInfo.GetImageEncoders(), c => c.FormatID == ImageFormat.Jpeg.Guid);
            var ep = new EncoderParameters(1);
            ep.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, (long)Quality);
            bmp.Save(os, codec, ep);
          }
          else
          {
            bmp.Save(os, ImageFormat.Png);
          }
          bytes = os.ToArray();
        }
      }
      xImage = XImage.FromStream(new MemoryStream(bytes));
      xImageFormat = embedFormat;
      return xImage;
    }

    internal bool IsFor(ImageBinary img, bool disable)
    {
      return ReferenceEquals(img.Data, data) && disable == disableTransparent;
    }
  }

  /// <summary>The images of one PDF document (JalvoRia.PDF.Document.Resources).</summary>
  public class PdfResources
  {
    private readonly List<ImageObject> images = new List<ImageObject>();
    private ImageObject lastObject;

    /// <summary>The object for these image bytes, made on first use.</summary>
    public ImageObject GetImageObject(ImageBinary img, bool disableTransparent)
    {
      foreach (ImageObject obj in images)
      {
        if (obj.IsFor(img, disableTransparent))
        {
          lastObject = obj;
          return obj;
        }
      }
      var created = new ImageObject(img, disableTransparent);
      images.Add(created);
      lastObject = created;
      return created;
    }

    /// <summary>Adds the soft mask of a transparent image: the image keeps its alpha channel when drawn.</summary>
    public ImageObject AddImageResource(ImageBinary img, ImageObject imageObject)
    {
      imageObject.HasMask = true;
      lastObject = imageObject;
      return imageObject;
    }

    /// <summary>The object last looked up for the image bytes given, or null.</summary>
    internal ImageObject Find(ImageBinary img)
    {
      if (lastObject != null && ReferenceEquals(lastObject.Data, img.Data))
        return lastObject;
      foreach (ImageObject obj in images)
      {
        if (ReferenceEquals(obj.Data, img.Data))
          return obj;
      }
      return null;
    }
  }
}
