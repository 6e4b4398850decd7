using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;

namespace JalvoRia.VBReport
{
  /// <summary>
  /// Image bytes as a shape or picture holds them, with the GDI+ type they decode to
  /// (typeof(Metafile) or typeof(Bitmap)). ReadImage decodes them; CloseImage frees the decoded image.
  /// </summary>
  public class ImageBinary
  {
    private readonly byte[] data;
    private readonly Type imageType;
    private MemoryStream stream;
    private Image image;

    public ImageBinary(byte[] data, Type imageType)
    {
      this.data = data;
      this.imageType = imageType;
    }

    public byte[] Data
    {
      get { return data; }
    }

    public Type Type
    {
      get { return imageType; }
    }

    public Image ReadImage()
    {
      if (image != null)
        return image;
      if (data == null || data.Length == 0)
        return null;
      // GDI+ needs the stream for as long as the image lives, so it stays open until CloseImage.
      stream = new MemoryStream(data);
      if (imageType == typeof(Metafile))
        image = new Metafile(stream);
      else
        image = Image.FromStream(stream);
      return image;
    }

    public void CloseImage()
    {
      if (image != null)
      {
        image.Dispose();
        image = null;
      }
      if (stream != null)
      {
        stream.Dispose();
        stream = null;
      }
    }
  }
}
