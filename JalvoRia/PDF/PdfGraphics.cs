/*
 * Draws one PDF page through PDFsharp's XGraphics while offering the calls of
 * System.Drawing.Graphics. The constructor scales XGraphics once so callers work in the page unit.
 * The world transform and clip are kept here as GDI+ objects and applied anew for each drawing
 * call between BeginDraw, which saves state, intersects the clip and prepends the world transform,
 * and EndDraw, which restores it, so no call leaves state behind. Pens and brushes are converted
 * on each call, XFonts are cached by family, size and style, and images come through the owning
 * document's resources.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Text;
using JalvoRia.PDF.Objects;
using JalvoRia.VBReport;
using PdfSharp.Drawing;
using PdfSharp.Pdf;
using GdiMatrix = System.Drawing.Drawing2D.Matrix;

namespace JalvoRia.PDF.Drawing
{
  /// <summary>A transform of the PDF surface, holding a GDI+ matrix.</summary>
  public class Matrix
  {
    private readonly GdiMatrix matrix;

    /// <summary>
    /// Both the constructor and TransformMatrix clone, so neither the caller nor the surface can
    /// change the other's matrix afterwards; null gives the identity.
    /// </summary>
    public Matrix(GdiMatrix matrix)
    {
      this.matrix = matrix == null ? new GdiMatrix() : matrix.Clone();
    }

    public GdiMatrix TransformMatrix
    {
      get { return matrix.Clone(); }
    }
  }

  /// <summary>
  /// Drawing surface of one PDF page with the calls and meaning of System.Drawing.Graphics: world
  /// transform, clip, pens, brushes, fonts and StringFormat layout, in the page unit given when the
  /// page was made.
  /// </summary>
  public class Graphics : IDisposable
  {
    private readonly JalvoRia.PDF.Document document;
    private XGraphics gfx;
    private readonly double unitToPoint;
    private GdiMatrix world = new GdiMatrix();
    // Clip in page units (before the world transform); null = none. clipRect is the same clip kept
    // exact while it is a plain rectangle.
    private Region clipRegion;
    private RectangleF? clipRect;
    private readonly Dictionary<string, XFont> fonts = new Dictionary<string, XFont>();

    internal Graphics(JalvoRia.PDF.Document document, PdfPage page, GraphicsUnit unit)
    {
      this.document = document;
      unitToPoint = PointsPerUnit(unit);
      gfx = XGraphics.FromPdfPage(page);
      gfx.ScaleTransform(unitToPoint);
    }

    /// <summary>
    /// Factor from one page unit to PDF points; for Display it is 0.72, so a page 850 units wide
    /// becomes 612 points. Point, World and any other unit are taken as points.
    /// </summary>
    internal static double PointsPerUnit(GraphicsUnit unit)
    {
      switch (unit)
      {
        case GraphicsUnit.Inch: return 72.0;
        case GraphicsUnit.Document: return 72.0 / 300.0;
        case GraphicsUnit.Millimeter: return 72.0 / 25.4;
        case GraphicsUnit.Display: return 72.0 / 100.0;
        case GraphicsUnit.Pixel: return 72.0 / 96.0;
        default: return 1.0;
      }
    }

    /// <summary>
    /// The getter gives a snapshot and the setter takes a copy, so later changes to the assigned
    /// Matrix do not reach the surface.
    /// </summary>
    public Matrix Transform
    {
      get { return new Matrix(world); }
      set { world = value.TransformMatrix; }
    }

    //--------------------------------------------------------------

    public void MultiplyTransform(GdiMatrix matrix)
    {
      // Prepend, as in GDI+, makes the new transform act on coordinates before the existing ones.
      world.Multiply(matrix, MatrixOrder.Prepend);
    }

    public void MultiplyTransform(GdiMatrix matrix, MatrixOrder order)
    {
      world.Multiply(matrix, order);
    }

    public void RotateTransform(float angle)
    {
      world.Rotate(angle, MatrixOrder.Prepend);
    }

    public void RotateTransform(float angle, MatrixOrder order)
    {
      world.Rotate(angle, order);
    }

    public void ScaleTransform(float sx, float sy)
    {
      world.Scale(sx, sy, MatrixOrder.Prepend);
    }

    public void ScaleTransform(float sx, float sy, MatrixOrder order)
    {
      world.Scale(sx, sy, order);
    }

    public void TranslateTransform(float dx, float dy)
    {
      world.Translate(dx, dy, MatrixOrder.Prepend);
    }

    public void TranslateTransform(float dx, float dy, MatrixOrder order)
    {
      world.Translate(dx, dy, order);
    }

    //--------------------------------------------------------------

    public void SetClip(GraphicsPath path)
    {
      SetClip(path, CombineMode.Replace);
    }

    public void SetClip(Rectangle rect)
    {
      SetClip((RectangleF)rect, CombineMode.Replace);
    }

    public void SetClip(RectangleF rect)
    {
      SetClip(rect, CombineMode.Replace);
    }

    public void SetClip(Rectangle rect, CombineMode combineMode)
    {
      SetClip((RectangleF)rect, combineMode);
    }

    public void SetClip(RectangleF rect, CombineMode combineMode)
    {
      // Elements are m11, m12, m21, m22, dx, dy; zero m12 and m21 mean only scaling and
      // translation, so the rectangle can be kept exact instead of as a region.
      float[] m = world.Elements;
      if (m[1] == 0 && m[2] == 0 && (combineMode == CombineMode.Replace || combineMode == CombineMode.Intersect))
      {
        // Without rotation the rectangle stays a rectangle in page units.
        PointF[] pts = { new PointF(rect.Left, rect.Top), new PointF(rect.Right, rect.Bottom) };
        world.TransformPoints(pts);
        // Min and max reorder the corners when a negative scale flips an axis; with a world that
        // doubles then shifts by 10, the rectangle (0, 0, 5, 5) becomes 10 to 20 on both axes.
        RectangleF r = RectangleF.FromLTRB(Math.Min(pts[0].X, pts[1].X), Math.Min(pts[0].Y, pts[1].Y),
          Math.Max(pts[0].X, pts[1].X), Math.Max(pts[0].Y, pts[1].Y));
        if (combineMode == CombineMode.Replace || clipRegion == null)
        {
          clipRect = r;
          clipRegion = new Region(r);
          return;
        }
        // A rectangle meets a rectangle exactly, so both the exact rectangle and the region are
        // narrowed; when the clip is already a non-rectangular region, the general path below is
        // used instead.
        if (clipRect.HasValue)
        {
          RectangleF c = clipRect.Value;
          c.Intersect(r);
          clipRect = c;
          clipRegion.Intersect(r);
          return;
        }
      }
      // Rotated or sheared worlds, and the other combine modes, go through a region so the
      // transform and the combination stay exact.
      using (var path = new GraphicsPath())
      {
        path.AddRectangle(rect);
        SetClip(path, combineMode);
      }
    }

    public void SetClip(GraphicsPath path, CombineMode combineMode)
    {
      using (var region = new Region(path))
      {
        SetClip(region, combineMode);
      }
    }

    public void SetClip(Region region, CombineMode combineMode)
    {
      // The region is cloned before it is moved into page units, leaving the caller's region as it
      // was; clipRect is dropped because the result may no longer be a rectangle.
      Region r = region.Clone();
      r.Transform(world);
      clipRect = null;
      if (clipRegion == null || combineMode == CombineMode.Replace)
      {
        if (clipRegion != null && combineMode != CombineMode.Replace)
          r.Dispose();
        clipRegion = combineMode == CombineMode.Replace || combineMode == CombineMode.Intersect || combineMode == CombineMode.Union
          || combineMode == CombineMode.Xor || combineMode == CombineMode.Complement ? r : null;
        return;
      }
      // With a clip already set, the new region is combined into it and then released.
      switch (combineMode)
      {
        case CombineMode.Intersect: clipRegion.Intersect(r); break;
        case CombineMode.Union: clipRegion.Union(r); break;
        case CombineMode.Xor: clipRegion.Xor(r); break;
        case CombineMode.Exclude: clipRegion.Exclude(r); break;
        case CombineMode.Complement: clipRegion.Complement(r); break;
      }
      r.Dispose();
    }

    public void ResetClip()
    {
      clipRegion = null;
      clipRect = null;
    }

    //--------------------------------------------------------------

    /// <summary>Starts one drawing call: clip (page units), then the world transform.</summary>
    private XGraphicsState BeginDraw()
    {
      // EndDraw restores this saved state, taking back both the clip and the transform added here.
      XGraphicsState state = gfx.Save();
      // The clip goes on before the world transform so it stays in page units; a negative width or
      // height from an empty intersection is held at zero, which clips everything away.
      if (clipRect.HasValue)
      {
        RectangleF r = clipRect.Value;
        gfx.IntersectClip(new XRect(r.X, r.Y, Math.Max(0, r.Width), Math.Max(0, r.Height)));
      }
      else if (clipRegion != null)
      {
        var path = new XGraphicsPath();
        RectangleF[] scans;
        // The region is already in page units, so it is read as scan rectangles through an
        // identity matrix and rebuilt as a PDF path.
        using (var identity = new GdiMatrix())
          scans = clipRegion.GetRegionScans(identity);
        foreach (RectangleF r in scans)
          path.AddRectangle(new XRect(r.X, r.Y, r.Width, r.Height));
        // An empty region still adds a zero-size rectangle, so it clips out everything instead of
        // leaving the page unclipped.
        if (scans.Length == 0)
          path.AddRectangle(new XRect(0, 0, 0, 0));
        gfx.IntersectClip(path);
      }
      float[] m = world.Elements;
      if (!world.IsIdentity)
        gfx.MultiplyTransform(new XMatrix(m[0], m[1], m[2], m[3], m[4], m[5]), XMatrixOrder.Prepend);
      return state;
    }

    private void EndDraw(XGraphicsState state)
    {
      gfx.Restore(state);
    }

    private static XColor ToXColor(Color c)
    {
      return XColor.FromArgb(c.A, c.R, c.G, c.B);
    }

    private static XPen ToXPen(Pen pen)
    {
      // The width is passed unchanged and so is measured in world units, since the pen is used
      // inside BeginDraw's transform.
      var xp = new XPen(ToXColor(pen.Color), pen.Width);
      switch (pen.DashStyle)
      {
        case DashStyle.Dash: xp.DashStyle = XDashStyle.Dash; break;
        case DashStyle.Dot: xp.DashStyle = XDashStyle.Dot; break;
        case DashStyle.DashDot: xp.DashStyle = XDashStyle.DashDot; break;
        case DashStyle.DashDotDot: xp.DashStyle = XDashStyle.DashDotDot; break;
        case DashStyle.Custom:
          {
            // Custom dash lengths are copied as given, from float to double.
            float[] p = pen.DashPattern;
            double[] d = new double[p.Length];
            for (int i = 0; i < p.Length; i++)
              d[i] = p[i];
            xp.DashPattern = d;
          }
          break;
      }
      // Only the start cap is read and it serves for both ends; Triangle and other caps become
      // flat.
      switch (pen.StartCap)
      {
        case LineCap.Round: xp.LineCap = XLineCap.Round; break;
        case LineCap.Square: xp.LineCap = XLineCap.Square; break;
        default: xp.LineCap = XLineCap.Flat; break;
      }
      switch (pen.LineJoin)
      {
        case LineJoin.Bevel: xp.LineJoin = XLineJoin.Bevel; break;
        case LineJoin.Round: xp.LineJoin = XLineJoin.Round; break;
        default: xp.LineJoin = XLineJoin.Miter; break;
      }
      return xp;
    }

    private static XBrush ToXBrush(Brush brush)
    {
      SolidBrush sb = brush as SolidBrush;
      if (sb != null)
        return new XSolidBrush(ToXColor(sb.Color));
      HatchBrush hb = brush as HatchBrush;
      if (hb != null)
      {
        // A hatch is shown as the even mix of its two colours.
        Color f = hb.ForegroundColor, b = hb.BackgroundColor;
        // Each channel is halved with integer division, so black on opaque white gives opaque 127,
        // 127, 127.
        return new XSolidBrush(XColor.FromArgb((f.A + b.A) / 2, (f.R + b.R) / 2, (f.G + b.G) / 2, (f.B + b.B) / 2));
      }
      LinearGradientBrush lb = brush as LinearGradientBrush;
      if (lb != null)
      {
        RectangleF r = lb.Rectangle;
        // The gradient axis is the rectangle's horizontal midline carried through the brush's
        // transform, which holds any angle; only the two end colours are used.
        PointF[] pts = { new PointF(r.Left, r.Top + r.Height / 2), new PointF(r.Right, r.Top + r.Height / 2) };
        using (GdiMatrix t = lb.Transform)
          t.TransformPoints(pts);
        // Coinciding end points cannot form a gradient, so the first colour is used as a solid
        // fill.
        if (pts[0] == pts[1])
          return new XSolidBrush(ToXColor(lb.LinearColors[0]));
        return new XLinearGradientBrush(new XPoint(pts[0].X, pts[0].Y), new XPoint(pts[1].X, pts[1].Y),
          ToXColor(lb.LinearColors[0]), ToXColor(lb.LinearColors[1]));
      }
      PathGradientBrush pb = brush as PathGradientBrush;
      if (pb != null)
        return new XSolidBrush(ToXColor(pb.CenterColor));
      // Any other brush, such as a texture, is drawn in a light grey.
      return new XSolidBrush(XColor.FromArgb(255, 192, 192, 192));
    }

    private static XPoint[] ToXPoints(PointF[] pt)
    {
      XPoint[] x = new XPoint[pt.Length];
      for (int i = 0; i < pt.Length; i++)
        x[i] = new XPoint(pt[i].X, pt[i].Y);
      return x;
    }

    private static XPoint[] ToXPoints(Point[] pt)
    {
      XPoint[] x = new XPoint[pt.Length];
      for (int i = 0; i < pt.Length; i++)
        x[i] = new XPoint(pt[i].X, pt[i].Y);
      return x;
    }

    /// <summary>The PDF font for a GDI+ font, its size taken into page units.</summary>
    private XFont ToXFont(Font font)
    {
      // Sizes in World units are already in drawing units; others are points divided by the unit
      // factor, so 10 points on a Display page is about 13.89 units, which the constructor's 0.72
      // scale turns back into 10 points.
      double em = font.Unit == GraphicsUnit.World ? font.Size : font.SizeInPoints / unitToPoint;
      XFontStyleEx style = XFontStyleEx.Regular;
      if (font.Bold) style |= XFontStyleEx.Bold;
      if (font.Italic) style |= XFontStyleEx.Italic;
      if (font.Underline) style |= XFontStyleEx.Underline;
      if (font.Strikeout) style |= XFontStyleEx.Strikeout;
      // The name asked for (a Japanese face may be missing here and stand in under another name).
      string family = string.IsNullOrEmpty(font.OriginalFontName) ? font.Name : font.OriginalFontName;
      // The "R" format keeps the size exact, so fonts that differ only slightly in size get
      // separate cache entries.
      string key = family + "|" + em.ToString("R") + "|" + (int)style;
      XFont xf;
      if (!fonts.TryGetValue(key, out xf))
      {
        // Unicode encoding lets Japanese and other non-Latin glyphs be embedded.
        xf = new XFont(family, em, style, new XPdfFontOptions(PdfFontEncoding.Unicode));
        fonts[key] = xf;
      }
      return xf;
    }

    //--------------------------------------------------------------

    public void FillRectangle(Brush brush, Rectangle rect)
    {
      FillRectangle(brush, (float)rect.X, rect.Y, rect.Width, rect.Height);
    }

    public void FillRectangle(Brush brush, RectangleF rect)
    {
      FillRectangle(brush, rect.X, rect.Y, rect.Width, rect.Height);
    }

    public void FillRectangle(Brush brush, int x, int y, int width, int height)
    {
      // Casting the first argument picks the float overload; without the cast this call would
      // resolve to itself.
      FillRectangle(brush, (float)x, y, width, height);
    }

    public void FillRectangle(Brush brush, float x, float y, float width, float height)
    {
      // Empty or inverted rectangles draw nothing.
      if (width <= 0 || height <= 0)
        return;
      XGraphicsState st = BeginDraw();
      gfx.DrawRectangle(ToXBrush(brush), x, y, width, height);
      EndDraw(st);
    }

    public void FillPolygon(Brush brush, Point[] pt)
    {
      FillPolygon(brush, pt, FillMode.Alternate);
    }

    public void FillPolygon(Brush brush, PointF[] pt)
    {
      FillPolygon(brush, pt, FillMode.Alternate);
    }

    public void FillPolygon(Brush brush, Point[] pt, FillMode fillMode)
    {
      FillPolygon(brush, ToXPoints(pt), fillMode);
    }

    public void FillPolygon(Brush brush, PointF[] pt, FillMode fillMode)
    {
      FillPolygon(brush, ToXPoints(pt), fillMode);
    }

    private void FillPolygon(Brush brush, XPoint[] pt, FillMode fillMode)
    {
      // Fewer than three points enclose no area, so nothing is filled.
      if (pt == null || pt.Length < 3)
        return;
      XGraphicsState st = BeginDraw();
      // Alternate is the fill mode the overloads above pass, as in GDI+.
      gfx.DrawPolygon(ToXBrush(brush), pt, fillMode == FillMode.Winding ? XFillMode.Winding : XFillMode.Alternate);
      EndDraw(st);
    }

    public void DrawLine(Pen pen, Point pt1, Point pt2)
    {
      DrawLine(pen, (float)pt1.X, pt1.Y, pt2.X, pt2.Y);
    }

    public void DrawLine(Pen pen, PointF pt1, PointF pt2)
    {
      DrawLine(pen, pt1.X, pt1.Y, pt2.X, pt2.Y);
    }

    /// <summary>As in ViewGraphics, the last two arguments are the end point.</summary>
    public void DrawLine(Pen pen, int x1, int y1, int x2, int y2)
    {
      DrawLine(pen, (float)x1, y1, x2, y2);
    }

    public void DrawLine(Pen pen, float x1, float y1, float x2, float y2)
    {
      XGraphicsState st = BeginDraw();
      gfx.DrawLine(ToXPen(pen), x1, y1, x2, y2);
      EndDraw(st);
    }

    public void DrawRectangle(Pen pen, Rectangle rect)
    {
      DrawRectangle(pen, (float)rect.X, rect.Y, rect.Width, rect.Height);
    }

    public void DrawRectangle(Pen pen, int x, int y, int width, int height)
    {
      DrawRectangle(pen, (float)x, y, width, height);
    }

    public void DrawRectangle(Pen pen, float x, float y, float width, float height)
    {
      XGraphicsState st = BeginDraw();
      gfx.DrawRectangle(ToXPen(pen), x, y, width, height);
      EndDraw(st);
    }

    public void DrawPolygon(Pen pen, Point[] pt)
    {
      DrawPolygon(pen, ToXPoints(pt));
    }

    public void DrawPolygon(Pen pen, PointF[] pt)
    {
      DrawPolygon(pen, ToXPoints(pt));
    }

    private void DrawPolygon(Pen pen, XPoint[] pt)
    {
      // An outline needs at least two points.
      if (pt == null || pt.Length < 2)
        return;
      XGraphicsState st = BeginDraw();
      gfx.DrawPolygon(ToXPen(pen), pt);
      EndDraw(st);
    }

    //--------------------------------------------------------------

    public void DrawString(string s, Font font, Brush brush, PointF pt)
    {
      // The point forms pass an empty rectangle with isRect false, so nothing wraps or clips and
      // alignment is taken about the point.
      DrawText(s, font, brush, new RectangleF(pt.X, pt.Y, 0, 0), false, null);
    }

    public void DrawString(string s, Font font, Brush brush, RectangleF rect)
    {
      DrawText(s, font, brush, rect, true, null);
    }

    public void DrawString(string s, Font font, Brush brush, PointF pt, StringFormat format)
    {
      DrawText(s, font, brush, new RectangleF(pt.X, pt.Y, 0, 0), false, format);
    }

    public void DrawString(string s, Font font, Brush brush, RectangleF rect, StringFormat format)
    {
      DrawText(s, font, brush, rect, true, format);
    }

    public void DrawString(string s, Font font, Brush brush, float x, float y)
    {
      DrawText(s, font, brush, new RectangleF(x, y, 0, 0), false, null);
    }

    public void DrawString(string s, Font font, Brush brush, float x, float y, StringFormat format)
    {
      DrawText(s, font, brush, new RectangleF(x, y, 0, 0), false, format);
    }

    /// <summary>Width of the text in page units, in the font given.</summary>
    public float GetTextSize(string text, Font font)
    {
      if (string.IsNullOrEmpty(text))
        return 0F;
      // Measured with the same font mapping used for drawing, so widths agree with what DrawText
      // lays out.
      return (float)gfx.MeasureString(text, ToXFont(font)).Width;
    }

    /// <summary>
    /// Lays out text as GDI+ does: lines break at line feeds and, in a layout rectangle without
    /// NoWrap, where a line would pass its width (after a space where there is one); Alignment and
    /// LineAlignment place the lines in the rectangle or about the point; the rectangle clips unless
    /// NoClip is set.
    /// </summary>
    private void DrawText(string s, Font font, Brush brush, RectangleF rect, bool isRect, StringFormat format)
    {
      if (string.IsNullOrEmpty(s))
        return;
      XFont xf = ToXFont(font);
      StringFormatFlags flags = format == null ? 0 : format.FormatFlags;
      // Wrapping needs a positive width and clipping needs both sides positive; each is turned off
      // by its StringFormat flag.
      bool wrap = isRect && rect.Width > 0 && (flags & StringFormatFlags.NoWrap) == 0;
      bool clip = isRect && rect.Width > 0 && rect.Height > 0 && (flags & StringFormatFlags.NoClip) == 0;
      StringAlignment align = format == null ? StringAlignment.Near : format.Alignment;
      StringAlignment lineAlign = format == null ? StringAlignment.Near : format.LineAlignment;
      // Right-to-left swaps Near and Far and leaves Center alone.
      if ((flags & StringFormatFlags.DirectionRightToLeft) != 0)
        align = align == StringAlignment.Near ? StringAlignment.Far : align == StringAlignment.Far ? StringAlignment.Near : align;

      List<string> lines = new List<string>();
      // CRLF and lone CR become line feeds first, so paragraphs split on one character.
      foreach (string para in s.Replace("\r\n", "\n").Replace('\r', '\n').Split('\n'))
      {
        if (!wrap)
        {
          lines.Add(para);
          continue;
        }
        WrapLine(para, xf, rect.Width, lines);
      }

      double lineHeight = xf.GetHeight();
      double total = lineHeight * lines.Count;
      double top;
      double height = isRect ? rect.Height : 0;
      switch (lineAlign)
      {
        // Example: height 100 with three lines of 12 gives a total of 36, so Center starts at Y +
        // 32 and Far at Y + 64. For a point the height is 0, so Center centres the block on Y and
        // Far ends it at Y.
        case StringAlignment.Center: top = rect.Y + (height - total) / 2; break;
        case StringAlignment.Far: top = rect.Y + height - total; break;
        default: top = rect.Y; break;
      }
      double width = isRect ? rect.Width : 0;

      XBrush xb = ToXBrush(brush);
      XGraphicsState st = BeginDraw();
      // This clip is set after BeginDraw, so the rectangle is in world coordinates and narrows any
      // clip already in force.
      if (clip)
        gfx.IntersectClip(new XRect(rect.X, rect.Y, rect.Width, rect.Height));
      for (int i = 0; i < lines.Count; i++)
      {
        string line = lines[i];
        // Empty lines draw nothing but keep their slot, since the y position comes from the index.
        if (line.Length == 0)
          continue;
        double x;
        // Near needs no width, so the measurement is skipped.
        double w = align == StringAlignment.Near ? 0 : gfx.MeasureString(line, xf).Width;
        switch (align)
        {
          case StringAlignment.Center: x = rect.X + (width - w) / 2; break;
          case StringAlignment.Far: x = rect.X + width - w; break;
          default: x = rect.X; break;
        }
        // TopLeft makes y the top of the line box, matching the top computed above.
        gfx.DrawString(line, xf, xb, x, top + i * lineHeight, XStringFormats.TopLeft);
      }
      EndDraw(st);
    }

    private void WrapLine(string para, XFont xf, double maxWidth, List<string> lines)
    {
      int start = 0;
      while (start < para.Length)
      {
        int end = start + 1;
        int lastSpace = -1;
        // The piece grows one character at a time while it still fits; lastSpace marks the
        // position just after a space, leaving out a space at the paragraph's end.
        while (end <= para.Length && gfx.MeasureString(para.Substring(start, end - start), xf).Width <= maxWidth)
        {
          if (end < para.Length && para[end - 1] == ' ')
            lastSpace = end;
          end++;
        }
        // The rest of the paragraph fits, so it becomes the last line.
        if (end > para.Length)
        {
          lines.Add(para.Substring(start));
          return;
        }
        // end - 1 characters fit; at least one is always taken.
        int cut = end - 1;
        // Example: with "ab cd" where four characters fit, the loop stops at end 5, so cut is 4;
        // the next character d is a letter, so cut moves back to 3, after the space, and the lines
        // become "ab" and "cd".
        if (cut <= start)
          cut = start + 1;
        else if (lastSpace > start && char.IsLetterOrDigit(para[cut]))
          cut = lastSpace;
        lines.Add(para.Substring(start, cut - start).TrimEnd(' '));
        start = cut;
        // Spaces at the break are dropped from the start of the next line.
        while (start < para.Length && para[start] == ' ')
          start++;
      }
      // An empty paragraph skips the loop and still yields one blank line.
      if (para.Length == 0)
        lines.Add("");
    }

    //--------------------------------------------------------------

    private ImageObject ImageObjectFor(ImageBinary img)
    {
      // The document's resources are searched first; GetImageObject is asked for one only when the
      // image is not found there.
      return document.Resources.Find(img) ?? document.Resources.GetImageObject(img, false);
    }

    public void DrawImage(ImageBinary img, Rectangle rectangle)
    {
      ImageObject obj = ImageObjectFor(img);
      // Quality is set from the document's current value before GetXImage on each draw.
      obj.Quality = document.Quality;
      XImage xi = obj.GetXImage();
      XGraphicsState st = BeginDraw();
      gfx.DrawImage(xi, rectangle.X, rectangle.Y, rectangle.Width, rectangle.Height);
      EndDraw(st);
    }

    /// <summary>Draws the image at its own physical size (its resolution), as GDI+ does.</summary>
    public void DrawImage(ImageBinary img, Point point)
    {
      ImageObject obj = ImageObjectFor(img);
      obj.Quality = document.Quality;
      XImage xi = obj.GetXImage();
      XGraphicsState st = BeginDraw();
      // Example: an image 144 points wide on a Display page is drawn 200 units wide.
      gfx.DrawImage(xi, point.X, point.Y, xi.PointWidth / unitToPoint, xi.PointHeight / unitToPoint);
      EndDraw(st);
    }

    public void Dispose()
    {
      // gfx is cleared so a second Dispose does nothing.
      if (gfx != null)
      {
        gfx.Dispose();
        gfx = null;
      }
    }
  }
}
