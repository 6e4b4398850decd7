/*
 * Sends each drawing call to one of three back ends, a GDI+ Graphics, a PDF graphics object or an
 * SvgGraphics object, chosen by the current GraphicsMode; a fourth mode, Calc, draws nothing and
 * measures instead. In Calc mode every shape, text or image is turned into corner points, mapped
 * through the GDI+ transform, boxed, clipped to the GDI+ clip bounds and unioned into a running
 * rectangle that Bounds returns. Transform and clip calls made in Calc mode go to the GDI+ object,
 * so later measurements follow them. The mode can be changed through its property between calls,
 * and the caller must supply the back end that matches it, plus the PDF document when images are
 * drawn in Pdf mode.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using JalvoRia.PDF;
using JalvoRia.PDF.Objects;
using JalvoRia.Svg;

namespace JalvoRia.VBReport
{
  /// <summary>
  /// Every drawing method switches on graphicsMode with no default branch, so a mode value that
  /// matches no case makes the call do nothing. The GDI+ object in viewGraphics is used both for
  /// on-screen drawing and, in Calc mode, for its transform, clip and text measuring, so Calc mode
  /// needs it set too.
  /// </summary>
  public class ViewGraphics
  {

    //--------------------------------------------------------------

    private Graphics viewGraphics;

    /// <summary>
    /// Used only in Pdf mode, where every drawing, clip and transform call is sent to it.
    /// </summary>
    private JalvoRia.PDF.Drawing.Graphics pdfGraphics;

    /// <summary>
    /// Used only in Svg mode; Svg mode reads and writes its Transform but does not send it the
    /// incremental transform calls.
    /// </summary>
    private SvgGraphics svgGraphics;

    /// <summary>
    /// Chooses the back end for each call; it is read on every call, not cached, so changing it
    /// takes effect on the next call.
    /// </summary>
    private GraphicsMode graphicsMode;

    /// <summary>
    /// Gives access to the PDF resource table used when images are drawn in Pdf mode; only the PDF
    /// constructor sets it, so it stays null otherwise.
    /// </summary>
    private JalvoRia.PDF.Document document = null;

    /// <summary>
    /// Copied into the EmbedFormat of each PDF image object before drawing; it can only be set from
    /// outside, through the write-only ImageType property.
    /// </summary>
    private ImageObject.ImageType imageType = default(ImageObject.ImageType);

    /// <summary>
    /// Passed to the PDF resource lookup for images; nothing in this class assigns it after its
    /// initializer, so those lookups always pass false.
    /// </summary>
    private bool disableTransParent = false;

    //--------------------------------------------------------------

    private RectangleF rcBounds = new RectangleF(0, 0, 0, 0);




    //--------------------------------------------------------------

    public ViewGraphics()
    {
      // Leaves every back end null, so Graphics (or the back end matching a later mode) must be
      // assigned before any drawing call.
      graphicsMode = GraphicsMode.Graphics;
      viewGraphics = null;
      pdfGraphics = null;
      imageType = default(ImageObject.ImageType);
    }

    public ViewGraphics(Graphics g, GraphicsMode graphicsMode)
    {
      // For GDI+ drawing or Calc measuring; the PDF and SVG back ends stay null.
      this.graphicsMode = graphicsMode;
      viewGraphics = g;
      pdfGraphics = null;
      imageType = default(ImageObject.ImageType);
    }

    /// <summary>
    /// The only constructor that sets the document, which Pdf-mode image drawing reads its
    /// resources from.
    /// </summary>
    public ViewGraphics(Graphics g, JalvoRia.PDF.Drawing.Graphics pg, JalvoRia.PDF.Document doc, GraphicsMode graphicsMode)
    {
      this.graphicsMode = graphicsMode;
      viewGraphics = g;
      pdfGraphics = pg;
      document = doc;
      imageType = default(ImageObject.ImageType);
    }

    /// <summary>
    /// The SVG constructor still takes a GDI+ Graphics, which the Calc-mode paths and the fallback
    /// in Transform would use.
    /// </summary>
    public ViewGraphics(Graphics g, SvgGraphics svg, GraphicsMode graphicsMode)
    {
      this.graphicsMode = graphicsMode;
      viewGraphics = g;
      pdfGraphics = null;
      svgGraphics = svg;
      imageType = default(ImageObject.ImageType);
    }

    /// <summary>
    /// Switching between Calc and a drawing mode on the same instance lets a caller measure a
    /// layout first and then draw it.
    /// </summary>
    public GraphicsMode GraphicsMode
    {
      get
      {
        return graphicsMode;
      }
      set
      {
        graphicsMode = value;
      }
    }

    public Graphics Graphics
    {
      get
      {
        return (viewGraphics);
      }
      set
      {
        viewGraphics = value;
      }
    }

    public JalvoRia.PDF.Drawing.Graphics PDFGraphics
    {
      get
      {
        return (pdfGraphics);
      }
      set
      {
        pdfGraphics = value;
      }
    }

    public SvgGraphics SvgGraphics
    {
      get
      {
        return (svgGraphics);
      }
      set
      {
        svgGraphics = value;
      }
    }

    /// <summary>
    /// Write-only; the stored value is read only by the two Pdf-mode DrawImage paths.
    /// </summary>
    public ImageObject.ImageType ImageType
    {
      set
      {
        imageType = value;
      }
    }

    //--------------------------------------------------------------

    public Matrix Transform
    {
      // Calc mode reads the GDI+ transform because that is the one CalculateDrawArea maps points
      // through; a mode matching no case also falls back to it.
      get
      {
        switch (graphicsMode)
        {
          case GraphicsMode.Graphics:
          case GraphicsMode.Calc:
            return (viewGraphics.Transform);
          case GraphicsMode.Pdf:
            return (pdfGraphics.Transform.TransformMatrix);
          case GraphicsMode.Svg:
            return (svgGraphics.Transform);
        }
        return (viewGraphics.Transform);
      }
      set
      {
        // Pdf mode wraps the GDI+ matrix in a new PDF Matrix, so later changes to the passed
        // matrix do not reach the PDF transform through this setter.
        switch (graphicsMode)
        {
          case GraphicsMode.Graphics:
          case GraphicsMode.Calc:
            viewGraphics.Transform = value;
            break;
          case GraphicsMode.Pdf:
            pdfGraphics.Transform = new JalvoRia.PDF.Drawing.Matrix(value);
            break;
          case GraphicsMode.Svg:
            svgGraphics.Transform = value;
            break;
        }
      }
    }

    /// <summary>
    /// Union of every area measured in Calc mode, in page coordinates after transform and clip;
    /// nothing in this class resets it, so it keeps growing for the life of the instance.
    /// </summary>
    public RectangleF Bounds
    {
      get
      {
        return (rcBounds);
      }
    }


    //--------------------------------------------------------------

    public void FillRectangle(Brush brush, Rectangle rect)
    {
      // In Calc mode the rectangle's four corners are measured instead of drawing, so a rotated
      // transform yields the box around the rotated rectangle.
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.FillRectangle(brush, rect);
          break;
        case GraphicsMode.Calc:
          CalculateDrawArea(GetRectPoints(rect));
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.FillRectangle(brush, rect);
          break;
        case GraphicsMode.Svg:
          svgGraphics.FillRectangle(brush, rect);
          break;
      }
    }

    public void FillRectangle(Brush brush, RectangleF rect)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.FillRectangle(brush, rect);
          break;
        case GraphicsMode.Calc:
          CalculateDrawArea(GetRectPoints(rect));
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.FillRectangle(brush, rect);
          break;
        case GraphicsMode.Svg:
          svgGraphics.FillRectangle(brush, rect);
          break;
      }
    }

    public void FillRectangle(Brush brush, int x, int y, int width, int height)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.FillRectangle(brush, x, y, width, height);
          break;
        case GraphicsMode.Calc:
          // The far corner is built as x + width, y + height, so a zero-size rectangle adds a
          // single point box of zero area.
          CalculateDrawArea(GetRectPoints(x, y, x + width, y + height));
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.FillRectangle(brush, x, y, width, height);
          break;
        case GraphicsMode.Svg:
          svgGraphics.FillRectangle(brush, x, y, width, height);
          break;
      }
    }

    public void FillRectangle(Brush brush, float x, float y, float width, float height)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.FillRectangle(brush, x, y, width, height);
          break;
        case GraphicsMode.Calc:
          CalculateDrawArea(GetRectPoints(x, y, x + width, y + height));
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.FillRectangle(brush, x, y, width, height);
          break;
        case GraphicsMode.Svg:
          svgGraphics.FillRectangle(brush, x, y, width, height);
          break;
      }
    }

    /// <summary>
    /// In Calc mode only the bounding box of the vertices matters, so the order and winding of the
    /// points have no effect on the measured area.
    /// </summary>
    public void FillPolygon(Brush brush, Point[] pt)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.FillPolygon(brush, pt);
          break;
        case GraphicsMode.Calc:
          CalculateDrawArea(pt);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.FillPolygon(brush, pt);
          break;
        case GraphicsMode.Svg:
          svgGraphics.FillPolygon(brush, pt);
          break;
      }
    }

    public void FillPolygon(Brush brush, PointF[] pt)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.FillPolygon(brush, pt);
          break;
        case GraphicsMode.Calc:
          CalculateDrawArea(pt);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.FillPolygon(brush, pt);
          break;
        case GraphicsMode.Svg:
          svgGraphics.FillPolygon(brush, pt);
          break;
      }
    }

    /// <summary>
    /// The fill mode changes only which inner areas are painted, so Calc mode ignores it and
    /// measures the vertices alone.
    /// </summary>
    public void FillPolygon(Brush brush, Point[] pt, FillMode fillMode)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.FillPolygon(brush, pt, fillMode);
          break;
        case GraphicsMode.Calc:
          CalculateDrawArea(pt);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.FillPolygon(brush, pt, fillMode);
          break;
        case GraphicsMode.Svg:
          svgGraphics.FillPolygon(brush, pt, fillMode);
          break;
      }
    }

    public void FillPolygon(Brush brush, PointF[] pt, FillMode fillMode)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.FillPolygon(brush, pt, fillMode);
          break;
        case GraphicsMode.Calc:
          CalculateDrawArea(pt);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.FillPolygon(brush, pt, fillMode);
          break;
        case GraphicsMode.Svg:
          svgGraphics.FillPolygon(brush, pt, fillMode);
          break;
      }
    }

    //--------------------------------------------------------------

    public void DrawLine(Pen pen, Point pt1, Point pt2)
    {
      // When both ends are equal, a 1×1 rectangle in the pen colour is filled instead of drawing
      // the line, through FillRectangle, so Calc mode records a 1×1 area at that point.
      if (pt1.X == pt2.X && pt1.Y == pt2.Y)
      {
        FillRectangle(new SolidBrush(pen.Color), new Rectangle(pt1.X, pt1.Y, 1, 1));
        return;
      }
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.DrawLine(pen, pt1, pt2);
          break;
        case GraphicsMode.Calc:
          // Calc mode boxes the two end points, e.g. (10,5) to (2,8) gives corners that
          // GetDrawArea turns into x 2 to 10, y 5 to 8, so the pen width is not included.
          CalculateDrawArea(GetRectPoints(pt1.X, pt1.Y, pt2.X, pt2.Y));
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.DrawLine(pen, pt1, pt2);
          break;
        case GraphicsMode.Svg:
          svgGraphics.DrawLine(pen, pt1, pt2);
          break;
      }
    }

    public void DrawLine(Pen pen, PointF pt1, PointF pt2)
    {
      if (pt1.X == pt2.X && pt1.Y == pt2.Y)
      {
        FillRectangle(new SolidBrush(pen.Color), new RectangleF(pt1.X, pt1.Y, 1, 1));
        return;
      }
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.DrawLine(pen, pt1, pt2);
          break;
        case GraphicsMode.Calc:
          CalculateDrawArea(GetRectPoints(pt1.X, pt1.Y, pt2.X, pt2.Y));
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.DrawLine(pen, pt1, pt2);
          break;
        case GraphicsMode.Svg:
          svgGraphics.DrawLine(pen, pt1, pt2);
          break;
      }
    }

    /// <summary>
    /// The last two values are passed to Graphics.DrawLine as the second point and to GetRectPoints
    /// as the far corner, so here they are an end position rather than a size, unlike in
    /// DrawRectangle.
    /// </summary>
    public void DrawLine(Pen pen, int x, int y, int width, int height)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.DrawLine(pen, x, y, width, height);
          break;
        case GraphicsMode.Calc:
          CalculateDrawArea(GetRectPoints(x, y, width, height));
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.DrawLine(pen, x, y, width, height);
          break;
        case GraphicsMode.Svg:
          svgGraphics.DrawLine(pen, x, y, width, height);
          break;
      }
    }

    public void DrawLine(Pen pen, float x, float y, float width, float height)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.DrawLine(pen, x, y, width, height);
          break;
        case GraphicsMode.Calc:
          CalculateDrawArea(GetRectPoints(x, y, width, height));
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.DrawLine(pen, x, y, width, height);
          break;
        case GraphicsMode.Svg:
          svgGraphics.DrawLine(pen, x, y, width, height);
          break;
      }
    }

    public void DrawRectangle(Pen pen, Rectangle rect)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.DrawRectangle(pen, rect);
          break;
        case GraphicsMode.Calc:
          CalculateDrawArea(GetRectPoints(rect));
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.DrawRectangle(pen, rect);
          break;
        case GraphicsMode.Svg:
          // The SVG back end is given the rectangle as four separate values rather than as a
          // Rectangle.
          svgGraphics.DrawRectangle(pen, rect.X, rect.Y, rect.Width, rect.Height);
          break;
      }
    }

    public void DrawRectangle(Pen pen, int x, int y, int width, int height)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.DrawRectangle(pen, x, y, width, height);
          break;
        case GraphicsMode.Calc:
          CalculateDrawArea(GetRectPoints(x, y, x + width, y + height));
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.DrawRectangle(pen, x, y, width, height);
          break;
        case GraphicsMode.Svg:
          svgGraphics.DrawRectangle(pen, x, y, width, height);
          break;
      }
    }

    public void DrawRectangle(Pen pen, float x, float y, float width, float height)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.DrawRectangle(pen, x, y, width, height);
          break;
        case GraphicsMode.Calc:
          CalculateDrawArea(GetRectPoints(x, y, x + width, y + height));
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.DrawRectangle(pen, x, y, width, height); break;
        case GraphicsMode.Svg:
          svgGraphics.DrawRectangle(pen, x, y, width, height);
          break;
      }
    }

    /// <summary>
    /// Calc mode boxes the vertices; the closing edge of the polygon lies inside that box, so it
    /// adds nothing.
    /// </summary>
    public void DrawPolygon(Pen pen, Point[] pt)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.DrawPolygon(pen, pt);
          break;
        case GraphicsMode.Calc:
          CalculateDrawArea(pt);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.DrawPolygon(pen, pt);
          break;
        case GraphicsMode.Svg:
          svgGraphics.DrawPolygon(pen, pt);
          break;
      }
    }

    public void DrawPolygon(Pen pen, PointF[] pt)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.DrawPolygon(pen, pt);
          break;
        case GraphicsMode.Calc:
          CalculateDrawArea(pt);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.DrawPolygon(pen, pt);
          break;
        case GraphicsMode.Svg:
          svgGraphics.DrawPolygon(pen, pt);
          break;
      }
    }

    //--------------------------------------------------------------

    public void DrawString(string s, Font font, Brush brush, PointF pt)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.DrawString(s, font, brush, pt);
          break;
        case GraphicsMode.Calc:
          {
            // With a null format GetTextArea uses a default StringFormat, whose near alignment
            // keeps the measured width non-negative, so the area starts at pt.
            RectangleF textArea = GetTextArea(s, font, null);
            textArea.X += pt.X;
            textArea.Y += pt.Y;
            CalculateDrawArea(GetRectPoints(textArea));
          }
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.DrawString(s, font, brush, pt);
          break;
        case GraphicsMode.Svg:
          svgGraphics.DrawString(s, font, brush, pt);
          break;
      }
    }

    public void DrawString(string s, Font font, Brush brush, RectangleF rect)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.DrawString(s, font, brush, rect);
          break;
        case GraphicsMode.Calc:
          {
            RectangleF textArea = GetTextArea(s, font, null);
            textArea.X += rect.X;
            textArea.Y += rect.Y;
            // Text outside the layout rectangle is clipped in GDI+ drawing, so only the part of
            // the measured area inside rect is recorded, and nothing at all when they do not meet.
            if (!textArea.IntersectsWith(rect))
              break;
            textArea.Intersect(rect);
            CalculateDrawArea(GetRectPoints(textArea));
          }
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.DrawString(s, font, brush, rect);
          break;
        case GraphicsMode.Svg:
          svgGraphics.DrawString(s, font, brush, rect);
          break;
      }
    }

    public void DrawString(string s, Font font, Brush brush, PointF pt, StringFormat format)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.DrawString(s, font, brush, pt, format);
          break;
        case GraphicsMode.Calc:
          {
            // With far alignment GetTextArea gives a negative width, so the corners span pt.X - w
            // to pt.X; GetDrawArea then sorts them into a box that ends at pt, where right-aligned
            // text ends.
            RectangleF textArea = GetTextArea(s, font, format);
            textArea.X += pt.X;
            textArea.Y += pt.Y;
            CalculateDrawArea(GetRectPoints(textArea));
          }
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.DrawString(s, font, brush, pt, format);
          break;
        case GraphicsMode.Svg:
          svgGraphics.DrawString(s, font, brush, pt, format);
          break;
      }
    }

    public void DrawString(string s, Font font, Brush brush, RectangleF rect, StringFormat format)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.DrawString(s, font, brush, rect, format);
          break;
        case GraphicsMode.Calc:
          {
            RectangleF textArea = GetTextArea(s, font, format);
            textArea.X += rect.X;
            textArea.Y += rect.Y;
            // A negative width means far alignment, so the text is placed to end at the right edge
            // of rect. For example rect X 10 and width 100 (Right 110) with text 30 wide gives a
            // width of -30, turned into X 80 and width 30.
            if (textArea.Width < 0)
              textArea = new RectangleF(rect.Right + textArea.Width, textArea.Y, -textArea.Width, textArea.Height);
            if (!textArea.IntersectsWith(rect))
              break;
            textArea.Intersect(rect);
            CalculateDrawArea(GetRectPoints(textArea));
          }
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.DrawString(s, font, brush, rect, format);
          break;
        case GraphicsMode.Svg:
          svgGraphics.DrawString(s, font, brush, rect, format);
          break;
      }
    }


    /// <summary>
    /// Same as the PointF overload, with the position given as two floats.
    /// </summary>
    public void DrawString(string s, Font font, Brush brush, float x, float y)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.DrawString(s, font, brush, x, y);
          break;
        case GraphicsMode.Calc:
          {
            RectangleF textArea = GetTextArea(s, font, null);
            textArea.X += x;
            textArea.Y += y;
            CalculateDrawArea(GetRectPoints(textArea));
          }
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.DrawString(s, font, brush, x, y);
          break;
        case GraphicsMode.Svg:
          svgGraphics.DrawString(s, font, brush, x, y);
          break;
      }
    }

    public void DrawString(string s, Font font, Brush brush, float x, float y, StringFormat format)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          viewGraphics.DrawString(s, font, brush, x, y, format);
          break;
        case GraphicsMode.Calc:
          {
            RectangleF textArea = GetTextArea(s, font, format);
            textArea.X += x;
            textArea.Y += y;
            CalculateDrawArea(GetRectPoints(textArea));
          }
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.DrawString(s, font, brush, x, y, format);
          break;
        case GraphicsMode.Svg:
          svgGraphics.DrawString(s, font, brush, x, y, format);
          break;
      }
    }

    //--------------------------------------------------------------

    public void DrawImage(byte[] imageData, Type iType, int x, int y)
    {
      // Wraps the coordinates in a Point and uses the Point overload, so the image is drawn at its
      // own size.
      DrawImage(imageData, iType, new Point(x, y));
    }

    public void DrawImage(byte[] imageData, Type iType, Rectangle rectangle)
    {
      ImageBinary img;
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          // The bytes are decoded into an Image for this one call and closed right after drawing.
          img = new ImageBinary(imageData, iType);
          viewGraphics.DrawImage(img.ReadImage(), rectangle);
          img.CloseImage();
          break;
        case GraphicsMode.Calc:
          // The target rectangle fixes the size, so the bytes are not decoded in Calc mode.
          CalculateDrawArea(GetRectPoints(rectangle));
          break;
        case GraphicsMode.Pdf:
          {
            img = new ImageBinary(imageData, iType);
            // The image object comes from the document's resources; its embed format is set from
            // imageType before drawing.
            ImageObject tmpObject = document.Resources.GetImageObject(img, disableTransParent);
            tmpObject.EmbedFormat = imageType;
            // When the object reports a transparent image, it is handed back to the resources
            // together with the image data through AddImageResource before the draw call.
            if (tmpObject.TransparentImage)
            {
              ImageObject imgTmp = tmpObject;
              tmpObject = document.Resources.AddImageResource(img, imgTmp);
            }
            pdfGraphics.DrawImage(img, rectangle);
          }
          break;
        case GraphicsMode.Svg:
          // The SVG back end receives the raw bytes, with no decoding in this class.
          svgGraphics.DrawImage(imageData, rectangle);
          break;
      }
    }

    public void DrawImage(byte[] imageData, Type iType, Point point)
    {
      ImageBinary img;
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          img = new ImageBinary(imageData, iType);
          viewGraphics.DrawImage(img.ReadImage(), point);
          img.CloseImage();
          break;
        case GraphicsMode.Calc:
          {
            // At a point the image keeps its own size, so it must be decoded to read Width and
            // Height, which are added to the point to get the far corner.
            img = new ImageBinary(imageData, iType);
            Image im = img.ReadImage();
            CalculateDrawArea(GetRectPoints(point.X, point.Y, point.X + im.Width, point.Y + im.Height));
            im = null;
            img.CloseImage();
          }
          break;
        case GraphicsMode.Pdf:
          {
            img = new ImageBinary(imageData, iType);
            ImageObject tmpObject = document.Resources.GetImageObject(img, disableTransParent);
            tmpObject.EmbedFormat = imageType;
            if (tmpObject.TransparentImage == true)
            {
              ImageObject imgTmp = tmpObject;
              tmpObject = document.Resources.AddImageResource(img, imgTmp);
            }
            pdfGraphics.DrawImage(img, point);
          }
          break;
        case GraphicsMode.Svg:
          svgGraphics.DrawImage(imageData, point);
          break;
      }
    }

    /// <summary>
    /// Decodes any image format that Bitmap can read, scales it to width × height and returns it
    /// encoded as PNG; it is static and uses no instance state.
    /// </summary>
    public static byte[] ResizeEmfToBmpBinary(byte[] imageBinary, int width, int height)
    {
      var ms = new MemoryStream(imageBinary);
      var bmp = new Bitmap(ms);
      // The Bitmap(Image, int, int) constructor does the scaling to the requested pixel size.
      var drawBmp = new Bitmap(bmp, width, height); 
      var os = new MemoryStream();
      drawBmp.Save(os, ImageFormat.Png);
      byte[] binary = os.ToArray();
      os.Close();
      os.Dispose();
      drawBmp.Dispose();
      bmp.Dispose();
      ms.Close();
      ms.Dispose();

      return binary;
    }

    //--------------------------------------------------------------

    public float GetTextSize(string text, Font font)
    {
      // Only Pdf mode measures, by asking the PDF back end; every other mode, Calc included,
      // returns 0.
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
          return (0F);
        case GraphicsMode.Pdf:
          return (pdfGraphics.GetTextSize(text, font));
        case GraphicsMode.Svg:
          return (0F);
      }
      return (0F);
    }

    //--------------------------------------------------------------

    public void SetClip(GraphicsPath path)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
        case GraphicsMode.Calc:
          // In Calc mode the clip is set on the GDI+ object, whose ClipBounds CalculateDrawArea
          // intersects each measured area with, so clipping narrows Bounds.
          viewGraphics.SetClip(path);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.SetClip(path);
          break;
        case GraphicsMode.Svg:
          svgGraphics.SetClip(path);
          break;
      }
    }

    public void SetClip(Rectangle rect)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
        case GraphicsMode.Calc:
          viewGraphics.SetClip(rect);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.SetClip(rect);
          break;
        case GraphicsMode.Svg:
          svgGraphics.SetClip(rect);
          break;
      }
    }

    public void SetClip(RectangleF rect)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
        case GraphicsMode.Calc:
          viewGraphics.SetClip(rect);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.SetClip(rect);
          break;
        case GraphicsMode.Svg:
          svgGraphics.SetClip(rect);
          break;
      }
    }

    public void SetClip(Region region, CombineMode combineMode)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
        case GraphicsMode.Calc:
          viewGraphics.SetClip(region, combineMode);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.SetClip(region, combineMode);
          break;
        case GraphicsMode.Svg:
          svgGraphics.SetClip(region, combineMode);
          break;
      }
    }

    public void SetClip(GraphicsPath path, CombineMode combineMode)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
        case GraphicsMode.Calc:
          viewGraphics.SetClip(path, combineMode);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.SetClip(path, combineMode);
          break;
        case GraphicsMode.Svg:
          svgGraphics.SetClip(path, combineMode);
          break;
      }
    }

    public void SetClip(Rectangle rect, CombineMode combineMode)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
        case GraphicsMode.Calc:
          viewGraphics.SetClip(rect, combineMode);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.SetClip(rect, combineMode);
          break;
        case GraphicsMode.Svg:
          svgGraphics.SetClip(rect, combineMode);
          break;
      }
    }

    public void SetClip(RectangleF rect, CombineMode combineMode)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
        case GraphicsMode.Calc:
          viewGraphics.SetClip(rect, combineMode);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.SetClip(rect, combineMode);
          break;
        case GraphicsMode.Svg:
          svgGraphics.SetClip(rect, combineMode);
          break;
      }
    }

    /// <summary>
    /// In GDI+, Calc and Svg modes this does not reset; it sets the clip from the given region and
    /// combine mode, which lets a caller restore a saved clip.
    /// </summary>
    public void ResetClip(Region region, CombineMode combineMode)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
        case GraphicsMode.Calc:
          viewGraphics.SetClip(region, combineMode);
          break;
        case GraphicsMode.Pdf:
          // Pdf mode ignores both arguments and clears the clip completely.
          pdfGraphics.ResetClip();
          break;
        case GraphicsMode.Svg:
          svgGraphics.SetClip(region, combineMode);
          break;
      }
    }

    //--------------------------------------------------------------

    public void MultiplyTransform(Matrix matrix)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
        case GraphicsMode.Calc:
          // In Calc mode the GDI+ transform is changed, so later shapes are measured through the
          // new transform as they would be drawn.
          viewGraphics.MultiplyTransform(matrix);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.MultiplyTransform(matrix);
          break;
        case GraphicsMode.Svg:
          break;
      }
    }

    public void MultiplyTransform(Matrix matrix, MatrixOrder order)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
        case GraphicsMode.Calc:
          viewGraphics.MultiplyTransform(matrix, order);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.MultiplyTransform(matrix, order);
          break;
        case GraphicsMode.Svg:
          break;
      }
    }

    public void RotateTransform(float angle)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
        case GraphicsMode.Calc:
          viewGraphics.RotateTransform(angle);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.RotateTransform(angle);
          break;
        case GraphicsMode.Svg:
          break;
      }
    }

    public void RotateTransform(float angle, MatrixOrder order)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
        case GraphicsMode.Calc:
          viewGraphics.RotateTransform(angle, order);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.RotateTransform(angle, order);
          break;
        case GraphicsMode.Svg:
          break;
      }
    }

    public void ScaleTransform(float sx, float sy)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
        case GraphicsMode.Calc:
          viewGraphics.ScaleTransform(sx, sy);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.ScaleTransform(sx, sy);
          break;
        case GraphicsMode.Svg:
          break;
      }
    }

    public void ScaleTransform(float sx, float sy, MatrixOrder order)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
        case GraphicsMode.Calc:
          viewGraphics.ScaleTransform(sx, sy, order);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.ScaleTransform(sx, sy, order);
          break;
        case GraphicsMode.Svg:
          break;
      }
    }

    public void TranslateTransform(float dx, float dy)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
        case GraphicsMode.Calc:
          viewGraphics.TranslateTransform(dx, dy);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.TranslateTransform(dx, dy);
          break;
        case GraphicsMode.Svg:
          break;
      }
    }

    public void TranslateTransform(float dx, float dy, MatrixOrder order)
    {
      switch (graphicsMode)
      {
        case GraphicsMode.Graphics:
        case GraphicsMode.Calc:
          viewGraphics.TranslateTransform(dx, dy, order);
          break;
        case GraphicsMode.Pdf:
          pdfGraphics.TranslateTransform(dx, dy, order);
          break;
        case GraphicsMode.Svg:
          break;
      }
    }
    /// <summary>
    /// Converts integer points to floats and passes them on; a null array adds nothing.
    /// </summary>
    private void CalculateDrawArea(Point[] points)
    {
      if (points == null)
        return;
      PointF[] pts = new PointF[points.Length];
      for (int i = 0; i < points.Length; i++)
        pts[i] = new PointF(points[i].X, points[i].Y);
      CalculateDrawArea(pts);
    }

    /// <summary>
    /// Maps the points from world to page coordinates with the current GDI+ transform, boxes them,
    /// keeps only the part inside the GDI+ clip bounds and folds that into rcBounds. A box that
    /// misses the clip leaves the bounds unchanged.
    /// </summary>
    private void CalculateDrawArea(PointF[] points)
    {
      if (points == null)
        return;
      // The six elements are the 2×3 affine matrix in the order m11, m12, m21, m22, dx, dy.
      float[] affine = viewGraphics.Transform.Elements;
      RectangleF clipArea = viewGraphics.ClipBounds;
      PointF[] ptSet = ConvertPagePoints(points, affine);
      RectangleF drawArea = GetDrawArea(ptSet);
      // Without this test Intersect would leave an empty rectangle that the union would then pull
      // toward the origin.
      if (!drawArea.IntersectsWith(clipArea))
        return;
      drawArea.Intersect(clipArea);
      // The all-zero start value is replaced rather than unioned. A union with it would stretch
      // the bounds out to the origin.
      if (rcBounds == RectangleF.Empty)
        rcBounds = drawArea;
      else
        rcBounds = RectangleF.Union(rcBounds, drawArea);
    }

    //--------------------------------------------------------------

    private PointF[] GetRectPoints(Rectangle rect)
    {
      return (GetRectPoints(rect.X, rect.Y, rect.Right, rect.Bottom));
    }

    private PointF[] GetRectPoints(RectangleF rect)
    {
      return (GetRectPoints(rect.X, rect.Y, rect.Right, rect.Bottom));
    }

    /// <summary>
    /// Returns the corners clockwise from (sx,sy) to (ex,ey); all four are needed because a rotated
    /// transform can move any of them to the outer edge.
    /// </summary>
    private PointF[] GetRectPoints(float sx, float sy, float ex, float ey)
    {
      PointF[] points = new PointF[4];
      points[0] = new PointF(sx, sy);
      points[1] = new PointF(ex, sy);
      points[2] = new PointF(ex, ey);
      points[3] = new PointF(sx, ey);
      return (points);
    }

    /// <summary>
    /// Maps each point through the transform read again from viewGraphics at the time of the call,
    /// so every point in one call uses the same matrix.
    /// </summary>
    private PointF[] ConvertPagePoints(PointF[] worldPoints, float[] affine)
    {
      PointF[] ptSet = new PointF[worldPoints.Length];
      float[] afn = viewGraphics.Transform.Elements;
      for (int ip = 0; ip < ptSet.Length; ip++)
      {
        ptSet[ip] = ConvertPagePoint(worldPoints[ip].X, worldPoints[ip].Y, afn);
      }
      return (ptSet);
    }

    private PointF ConvertPagePoint(float wx, float wy, float[] affine)
    {
      // Standard affine mapping: with a translation of (10,20), elements [1,0,0,1,10,20], the
      // point (5,5) becomes (15,25).
      float px = wx * affine[0] + wy * affine[2] + 1F * affine[4];
      float py = wx * affine[1] + wy * affine[3] + 1F * affine[5];
      return (new PointF(px, py));
    }

    /// <summary>
    /// Returns the smallest axis-aligned rectangle holding all points, so corners given in any
    /// order or with negative sizes come out with a non-negative width and height.
    /// </summary>
    private RectangleF GetDrawArea(PointF[] pagePoints)
    {
      float left = float.MaxValue;
      float top = float.MaxValue;
      float right = float.MinValue;
      float bottom = float.MinValue;
      foreach (PointF pt in pagePoints)
      {
        if (left > pt.X)
          left = pt.X;
        if (top > pt.Y)
          top = pt.Y;
        if (right < pt.X)
          right = pt.X;
        if (bottom < pt.Y)
          bottom = pt.Y;
      }
      // An empty array leaves the starting extremes in place, giving a negative width and height.
      return (new RectangleF(left, top, right - left, bottom - top));
    }

    /// <summary>
    /// Measures the text size in world units and returns it as a rectangle at the origin, with a
    /// negative width to mark far alignment; callers move it to the drawing position.
    /// </summary>
    private RectangleF GetTextArea(string message, Font font, StringFormat format)
    {
      StringFormat sFormat = null;
      if (format == null)
        sFormat = new StringFormat();
      else
        sFormat = (StringFormat)format.Clone();

      // The transform and clip are saved so measuring can run with neither applied and then put
      // them back, since CalculateDrawArea reads both straight after.
      Matrix oldTransform = viewGraphics.Transform;
      Region oldClip = viewGraphics.Clip;

      viewGraphics.ResetTransform();
      viewGraphics.ResetClip();

      // A layout width of 65536 lets the text wrap only where it has line breaks or is extremely
      // long, so the size is close to its natural single-block size.
      SizeF sz = viewGraphics.MeasureString(message, font, 65536, sFormat);

      RectangleF r = new RectangleF(0F, 0F, sz.Width, sz.Height);
      // The negative width tells the callers that the text extends to the left of the anchor
      // rather than to the right.
      if (sFormat.Alignment == StringAlignment.Far)
        r.Width = -r.Width;

      // Restoring before returning keeps the caller's transform and clip in place for the
      // measuring that follows.
      viewGraphics.Transform = oldTransform;
      viewGraphics.Clip = oldClip;
      sFormat.Dispose();
      sFormat = null;
      return (r);
    }

    //--------------------------------------------------------------

  }

}
