/*
 * Mimics part of the System.Drawing Graphics drawing API by writing SVG element markup, one
 * element per line, to the TextWriter given to the constructor. Each drawing call reads PageUnit,
 * DpiX and DpiY at call time, asks SvgDocument.PointFactor for separate X and Y multipliers, and
 * writes coordinates scaled to points. When Transform is set and has a nonzero offset, its matrix
 * is appended as a transform attribute. Images and texture fills are embedded as base64 data URIs,
 * with the MIME type found by loading the bytes as an Image. Only elements are written, so the
 * caller supplies the surrounding svg markup.
 */
#region using directives

using System;
using System.CodeDom.Compiler;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Text;
using System.Web;
#endregion

namespace JalvoRia.Svg
{
	public class SvgGraphics
	{
		//=====================================================================
		// フィールド
		//---------------------------------------------------------------------
		private TextWriter				writer			= null;
		
		/// <summary>
		/// With the default Pixel unit and 96 dpi, each coordinate is multiplied by 72/96 = 0.75.
		/// </summary>
		private GraphicsUnit			pageUnit		= GraphicsUnit.Pixel;
		
		private double					dpiX			= 96;

		private double					dpiY			= 96;
		
		private System.Drawing.Text.TextRenderingHint textRenderingHint;

		/// <summary>
		/// A null value means no transform attribute is written. The getter returns the same Matrix
		/// object, so changing that object after assigning it changes what later calls emit.
		/// </summary>
		private System.Drawing.Drawing2D.Matrix transform = null;
		
		public SvgGraphics(TextWriter writer)
		{
			this.writer = writer;
		}

		/// <summary>
		/// Write-only: the value is just stored in the textRenderingHint field.
		/// </summary>
		public System.Drawing.Text.TextRenderingHint TextRenderingHint
		{
			set
			{
				textRenderingHint = value;
			}
		}
		
		/// <summary>
		/// Sets the multiplier that every drawing call applies. It can be changed between calls and
		/// affects only later output.
		/// </summary>
		public GraphicsUnit PageUnit
		{
			get
			{
				return pageUnit;
			}
			set
			{
				pageUnit = value;
			}
		}

		/// <summary>
		/// Used for the Pixel factor along X and for the pixel width of texture bitmaps.
		/// </summary>
		public double DpiX
		{
			get
			{
				return dpiX;
			}
			set
			{
				dpiX = value;
			}
		}

		/// <summary>
		/// Used for the Pixel factor along Y, for the height of texture bitmaps and for the font
		/// size in DrawString.
		/// </summary>
		public double DpiY
		{
			get
			{
				return dpiY;
			}
			set
			{
				dpiY = value;
			}
		}

		public System.Drawing.Drawing2D.Matrix Transform
		{
			get
			{
				return transform;
			}
			set
			{
				transform = value;
			}
		}

		public void FillRectangle(Brush brush, Rectangle rc)
		{
			FillRectangle(brush, (float)rc.X, (float)rc.Y, (float)rc.Width, (float)rc.Height);
		}

		public void FillRectangle(Brush brush, RectangleF rc)
		{
			FillRectangle(brush, rc.X, rc.Y, rc.Width, rc.Height);
		}

		public void FillRectangle(Brush brush, Int32 sx, Int32 sy, Int32 ex, Int32 ey)
		{
			FillRectangle(brush, (float)sx, (float)sy, (float)ex, (float)ey);
		}

		/// <summary>
		/// Despite their names, ex and ey are written as width and height, not as end coordinates.
		/// The Int32, Rectangle and RectangleF overloads forward to this method in the same way.
		/// </summary>
		public void FillRectangle(Brush brush, float sx, float sy, float ex, float ey)
		{
			// Both factors are recomputed on every call from the current PageUnit and resolution,
			// so a change of unit takes effect immediately.
			float pointFactorX = SvgDocument.PointFactor(pageUnit, dpiX);
			float pointFactorY = SvgDocument.PointFactor(pageUnit, dpiY);
			
			// A texture fill is rasterized into a bitmap whose pixel size is the given size scaled
			// back to 96 dpi. For example, width 200 at DpiX 192 gives 100 pixels. The bitmap is
			// then embedded as an image element, and this path writes no transform attribute.
			if (brush is TextureBrush)
			{
				TextureBrush b = (TextureBrush)brush;

				Bitmap bm = new Bitmap((int)(ex * 96f / dpiX), (int)(ey * 96f / dpiY));
				Graphics grp = Graphics.FromImage(bm);
				// Filling from 0, 0 means the texture pattern starts at the bitmap's corner, not
				// at sx, sy.
				grp.FillRectangle(b, 0, 0, (int)(ex * 96f / dpiX), (int)(ey * 96f / dpiY));
				ImageConverter converter = new ImageConverter();
				// GetImageMimeType reloads these bytes to choose the MIME type for the data URI.
				var imageBytes = (byte[])converter.ConvertTo(bm, typeof(byte[]));
				string imageData = "data:" + GetImageMimeType(imageBytes) + ";base64," + Convert.ToBase64String(imageBytes);
				writer.WriteLine(string.Format(CultureInfo.InvariantCulture, @"<image x=""{0}"" y=""{1}"" width=""{2}"" height=""{3}"" xlink:href=""{4}"" />",
						sx * pointFactorX,
						sy * pointFactorY,
						ex * pointFactorX,
						ey * pointFactorY,
						imageData));

				grp.Dispose();
				bm.Dispose();
			}
			else
			{
				// Any brush that is not a TextureBrush must be a SolidBrush. The cast throws
				// InvalidCastException for other brushes, such as LinearGradientBrush.
				SolidBrush b = (SolidBrush)brush;
		
				// Position and size are scaled separately on each axis. For example, 100 by 50 in
				// Pixel units at 96 dpi becomes width 75 and height 37.5.
				StringBuilder stringBuilder = new StringBuilder(string.Format(CultureInfo.InvariantCulture,
					@"x=""{0}"" y=""{1}"" width=""{2}"" height=""{3}"" fill=""{4}""",
					sx * pointFactorX,
					sy * pointFactorY,
					ex * pointFactorX,
					ey * pointFactorY,
					GetHexColor(b.Color)));
		
				if (transform != null)
				{
					// Only a nonzero translation triggers the attribute. Elements 0 to 3 are the
					// unitless scale and shear and are written unchanged. The offsets in elements
					// 4 and 5 are in page units, so they are scaled to points like the
					// coordinates. Each number is rounded to at most six decimals.
					if (transform.OffsetX != 0 || transform.OffsetY != 0)
					{
						stringBuilder.Append(string.Format(CultureInfo.InvariantCulture,
							@" transform=""matrix({0:0.######} {1:0.######} {2:0.######} {3:0.######} {4:0.######} {5:0.######})""",
							transform.Elements[0],
							transform.Elements[1],
							transform.Elements[2],
							transform.Elements[3],
							transform.Elements[4] * pointFactorX,
							transform.Elements[5] * pointFactorY));
					}
				}
		
				writer.WriteLine(string.Format(@"<rect {0} />", stringBuilder.ToString()));
			}
		}

		public void FillPolygon(Brush brush, Point[] pt)
		{
			float pointFactorX = SvgDocument.PointFactor(pageUnit, dpiX);
			float pointFactorY = SvgDocument.PointFactor(pageUnit, dpiY);
			
			StringBuilder builder = new StringBuilder();
			// Each vertex becomes "x, y " in points. For example, (10, 20) in Pixel units at 96
			// dpi becomes "7.5, 15". The trailing space is trimmed below, and an empty array
			// yields an empty points attribute.
			foreach (Point point in pt)
			{ 
				builder.Append(string.Format(CultureInfo.InvariantCulture, @"{0}, {1} ", point.X * pointFactorX, point.Y * pointFactorY));
			}
				
			StringBuilder stringBuilder = new StringBuilder();
			// A TextureBrush is not sampled here; the polygon gets a plain white fill.
			if (brush is TextureBrush)
			{
				TextureBrush b = (TextureBrush)brush;
				stringBuilder = new StringBuilder(string.Format(
					@"fill=""{0}"" points=""{1}""",
					GetHexColor(Color.White),
					builder.ToString().TrimEnd()));
			}
			else
			{
				SolidBrush b = (SolidBrush)brush;
				// Only a fully transparent color (A == 0) adds fill-opacity 0. GetHexColor drops
				// alpha, so any other alpha is written as the opaque RGB color.
				string strOpacity = (b.Color.A == 0) ? @" fill-opacity=""0""" : "";
				stringBuilder = new StringBuilder(string.Format(
					@"fill=""{0}""{1} points=""{2}""",
					GetHexColor(b.Color),
					strOpacity,
					builder.ToString().TrimEnd()));
			}
		
			
			// Same rule as in FillRectangle: the matrix is written only when its translation is
			// nonzero, with the offsets scaled to points.
			if (transform != null)
			{
				if (transform.OffsetX != 0 || transform.OffsetY != 0)
				{
					stringBuilder.Append(string.Format(CultureInfo.InvariantCulture,
						@" transform=""matrix({0:0.######} {1:0.######} {2:0.######} {3:0.######} {4:0.######} {5:0.######})""",
						transform.Elements[0],
						transform.Elements[1],
						transform.Elements[2],
						transform.Elements[3],
						transform.Elements[4] * pointFactorX,
						transform.Elements[5] * pointFactorY));
				}
			}
			
			writer.WriteLine(string.Format(@"<polygon {0} />", stringBuilder.ToString()));
		}

		public void FillPolygon(Brush brush, PointF[] pt)
		{
			float pointFactorX = SvgDocument.PointFactor(pageUnit, dpiX);
			float pointFactorY = SvgDocument.PointFactor(pageUnit, dpiY);
			
			StringBuilder builder = new StringBuilder();
			foreach (PointF point in pt)
			{ 
				// Fractional inputs scale the same way; 1.5 in Pixel units at 96 dpi becomes
				// 1.125.
				builder.Append(string.Format(CultureInfo.InvariantCulture, @"{0}, {1} ", point.X * pointFactorX, point.Y * pointFactorY));
			}
				
			StringBuilder stringBuilder = new StringBuilder();
			if (brush is TextureBrush)
			{
				TextureBrush b = (TextureBrush)brush;
				stringBuilder = new StringBuilder(string.Format(
					@"fill=""{0}"" points=""{1}""",
					GetHexColor(Color.White),
					builder.ToString().TrimEnd()));
			}
			else
			{
				SolidBrush b = (SolidBrush)brush;
				string strOpacity = (b.Color.A == 0) ? @" fill-opacity=""0""" : "";
				stringBuilder = new StringBuilder(string.Format(
					@"fill=""{0}""{1} points=""{2}""",
					GetHexColor(b.Color),
					strOpacity,
					builder.ToString().TrimEnd()));
			}
			
			if (transform != null)
			{
				if (transform.OffsetX != 0 || transform.OffsetY != 0)
				{
					stringBuilder.Append(string.Format(CultureInfo.InvariantCulture,
						@" transform=""matrix({0:0.######} {1:0.######} {2:0.######} {3:0.######} {4:0.######} {5:0.######})""",
						transform.Elements[0],
						transform.Elements[1],
						transform.Elements[2],
						transform.Elements[3],
						transform.Elements[4] * pointFactorX,
						transform.Elements[5] * pointFactorY));
				}
			}
			
			writer.WriteLine(string.Format(@"<polygon {0} />", stringBuilder.ToString()));
		}

		public void FillPolygon(Brush brush, Point[] pt, FillMode fillMode)
		{
			float pointFactorX = SvgDocument.PointFactor(pageUnit, dpiX);
			float pointFactorY = SvgDocument.PointFactor(pageUnit, dpiY);
			
			StringBuilder builder = new StringBuilder();
			foreach (Point point in pt)
			{ 
				builder.Append(string.Format(CultureInfo.InvariantCulture, @"{0}, {1} ", point.X * pointFactorX, point.Y * pointFactorY));
			}
				
			StringBuilder stringBuilder = new StringBuilder();
			if (brush is TextureBrush)
			{
				TextureBrush b = (TextureBrush)brush;
				stringBuilder = new StringBuilder(string.Format(
					@"fill=""{0}"" points=""{1}""",
					GetHexColor(Color.White),
					builder.ToString().TrimEnd()));
			}
			else
			{
				SolidBrush b = (SolidBrush)brush;
				string strOpacity = (b.Color.A == 0) ? @" fill-opacity=""0""" : "";
				stringBuilder = new StringBuilder(string.Format(
					@"fill=""{0}""{1} points=""{2}""",
					GetHexColor(b.Color),
					strOpacity,
					builder.ToString().TrimEnd()));
			}

			
			if (transform != null)
			{
				if (transform.OffsetX != 0 || transform.OffsetY != 0)
				{
					stringBuilder.Append(string.Format(CultureInfo.InvariantCulture,
						@" transform=""matrix({0:0.######} {1:0.######} {2:0.######} {3:0.######} {4:0.######} {5:0.######})""",
						transform.Elements[0],
						transform.Elements[1],
						transform.Elements[2],
						transform.Elements[3],
						transform.Elements[4] * pointFactorX,
						transform.Elements[5] * pointFactorY));
				}
			}
			
			writer.WriteLine(string.Format(@"<polygon {0} />", stringBuilder.ToString()));
		}

		public void FillPolygon(Brush brush, PointF[] pt, FillMode fillMode)
		{	
			float pointFactorX = SvgDocument.PointFactor(pageUnit, dpiX);
			float pointFactorY = SvgDocument.PointFactor(pageUnit, dpiY);
			
			StringBuilder builder = new StringBuilder();
			foreach (PointF point in pt)
			{ 
				builder.Append(string.Format(CultureInfo.InvariantCulture, @"{0}, {1} ", point.X * pointFactorX, point.Y * pointFactorY));
			}
				
			StringBuilder stringBuilder = new StringBuilder();
			if (brush is TextureBrush)
			{
				TextureBrush b = (TextureBrush)brush;
				stringBuilder = new StringBuilder(string.Format(
					@"fill=""{0}"" points=""{1}""",
					GetHexColor(Color.White),
					builder.ToString().TrimEnd()));
			}
			else
			{
				SolidBrush b = (SolidBrush)brush;
				stringBuilder = new StringBuilder(string.Format(
					@"fill=""{0}"" points=""{1}""",
					GetHexColor(b.Color),
					builder.ToString().TrimEnd()));
			}

			
			if (transform != null)
			{
				if (transform.OffsetX != 0 || transform.OffsetY != 0)
				{
					stringBuilder.Append(string.Format(CultureInfo.InvariantCulture,
						@" transform=""matrix({0:0.######} {1:0.######} {2:0.######} {3:0.######} {4:0.######} {5:0.######})""",
						transform.Elements[0],
						transform.Elements[1],
						transform.Elements[2],
						transform.Elements[3],
						transform.Elements[4] * pointFactorX,
						transform.Elements[5] * pointFactorY));
				}
			}
			
			writer.WriteLine(string.Format(@"<polygon {0} />", stringBuilder.ToString()));
		}

		public void DrawLine(Pen pen, Point pt1, Point pt2)
		{
			DrawLine(pen, (float)pt1.X, (float)pt1.Y, (float)pt2.X, (float)pt2.Y);
		}

		public void DrawLine(Pen pen, PointF pt1, PointF pt2)
		{
			DrawLine(pen, pt1.X, pt1.Y, pt2.X, pt2.Y);
		}

		public void DrawLine(Pen pen, int x, int y, int width, int height)
		{
			DrawLine(pen, (float)x, (float)y, (float)width, (float)height);
		}

		/// <summary>
		/// The width and height parameters are written as the second endpoint (x2, y2), not as
		/// extents. The Point and PointF overloads pass their second point in these slots.
		/// </summary>
		public void DrawLine(Pen pen, float x, float y, float width, float height)
		{
			float pointFactorX = SvgDocument.PointFactor(pageUnit, dpiX);
			float pointFactorY = SvgDocument.PointFactor(pageUnit, dpiY);
			
			// The stroke width is scaled by the X factor only, so when DpiX and DpiY differ it
			// follows the horizontal resolution.
			StringBuilder stringBuilder = new StringBuilder(string.Format(CultureInfo.InvariantCulture,
				@"x1=""{0}"" y1=""{1}"" x2=""{2}"" y2=""{3}"" stroke=""{4}"" stroke-width=""{5}""",
				x * pointFactorX,
				y * pointFactorY,
				width * pointFactorX,
				height * pointFactorY,
				GetHexColor(pen.Color),
				((pen.Width * pointFactorX).ToString(CultureInfo.InvariantCulture))));
		
			// The matrix is written only for a nonzero offset, as in the fill methods.
			if (transform != null)
			{
				if (transform.OffsetX != 0 || transform.OffsetY != 0)
				{
					stringBuilder.Append(string.Format(CultureInfo.InvariantCulture,
						@" transform=""matrix({0:0.######} {1:0.######} {2:0.######} {3:0.######} {4:0.######} {5:0.######})""",
						transform.Elements[0],
						transform.Elements[1],
						transform.Elements[2],
						transform.Elements[3],
						transform.Elements[4] * pointFactorX,
						transform.Elements[5] * pointFactorY));
				}
			}
		
			writer.WriteLine(string.Format(@"<line {0} />", stringBuilder.ToString()));
		}

		public void DrawRectangle(Pen pen, Rectangle rect)
		{
			DrawRectangle(pen, (float)rect.X, (float)rect.Y, (float)rect.Width, (float)rect.Height);
		}

		public void DrawRectangle(Pen pen, Int32 x, Int32 y, Int32 width, Int32 height)
		{
			DrawRectangle(pen, (float)x, (float)y, (float)width, (float)height);
		}

		public void DrawRectangle(Pen pen, float x, float y, float width, float height)
		{
			float pointFactorX = SvgDocument.PointFactor(pageUnit, dpiX);
			float pointFactorY = SvgDocument.PointFactor(pageUnit, dpiY);
			
			// Setting fill to none leaves the interior unpainted, so only the outline is drawn.
			StringBuilder stringBuilder = new StringBuilder(string.Format(CultureInfo.InvariantCulture,
				@"x=""{0}"" y=""{1}"" width=""{2}"" height=""{3}"" fill=""none"" stroke=""{4}"" stroke-width=""{5}""",
				x * pointFactorX,
				y * pointFactorY,
				width * pointFactorX,
				height * pointFactorY,
				GetHexColor(pen.Color),
				(pen.Width * pointFactorX).ToString(CultureInfo.InvariantCulture)));
		
			if (transform != null)
			{
				if (transform.OffsetX != 0 || transform.OffsetY != 0)
				{
					stringBuilder.Append(string.Format(CultureInfo.InvariantCulture,
						@" transform=""matrix({0:0.######} {1:0.######} {2:0.######} {3:0.######} {4:0.######} {5:0.######})""",
						transform.Elements[0],
						transform.Elements[1],
						transform.Elements[2],
						transform.Elements[3],
						transform.Elements[4] * pointFactorX,
						transform.Elements[5] * pointFactorY));
				}
			}
		
			writer.WriteLine(string.Format(@"<rect {0} />", stringBuilder.ToString()));
		}

		public void DrawPolygon(Pen pen, Point[] pt)
		{
			float pointFactorX = SvgDocument.PointFactor(pageUnit, dpiX);
			float pointFactorY = SvgDocument.PointFactor(pageUnit, dpiY);
			
			StringBuilder builder = new StringBuilder();
			// Vertices are listed as in FillPolygon. An SVG polygon closes the outline back to its
			// first point.
			foreach (Point point in pt)
			{ 
				builder.Append(string.Format(CultureInfo.InvariantCulture, @"{0}, {1} ", point.X * pointFactorX, point.Y * pointFactorY));
			}

			// A fully transparent pen adds stroke-opacity 0. Otherwise the alpha is dropped along
			// with the hex color.
			string strOpacity = (pen.Color.A == 0) ? @" stroke-opacity=""0""" : "";
			StringBuilder stringBuilder = new StringBuilder(string.Format(CultureInfo.InvariantCulture,
				@"fill=""none"" stroke=""{0}""{1} stroke-width=""{2}"" points=""{3}""",
				GetHexColor(pen.Color),
				strOpacity,
				(pen.Width * pointFactorX).ToString(CultureInfo.InvariantCulture),
				builder.ToString().TrimEnd()));
			
			if (transform != null)
			{
				if (transform.OffsetX != 0 || transform.OffsetY != 0)
				{
					stringBuilder.Append(string.Format(CultureInfo.InvariantCulture,
						@" transform=""matrix({0:0.######} {1:0.######} {2:0.######} {3:0.######} {4:0.######} {5:0.######})""",
						transform.Elements[0],
						transform.Elements[1],
						transform.Elements[2],
						transform.Elements[3],
						transform.Elements[4] * pointFactorX,
						transform.Elements[5] * pointFactorY));
				}
			}
			
			writer.WriteLine(string.Format(@"<polygon {0} />", stringBuilder.ToString()));
		}

		public void DrawPolygon(Pen pen, PointF[] pt)
		{
			float pointFactorX = SvgDocument.PointFactor(pageUnit, dpiX);
			float pointFactorY = SvgDocument.PointFactor(pageUnit, dpiY);
			
			StringBuilder builder = new StringBuilder();
			foreach (PointF point in pt)
			{ 
				builder.Append(string.Format(CultureInfo.InvariantCulture, @"{0}, {1} ", point.X * pointFactorX, point.Y * pointFactorY));
			}

			string strOpacity = (pen.Color.A == 0) ? @" stroke-opacity=""0""" : "";
			StringBuilder stringBuilder = new StringBuilder(string.Format(CultureInfo.InvariantCulture,
				@"fill=""none"" stroke=""{0}""{1} stroke-width=""{2}"" points=""{3}""",
				GetHexColor(pen.Color),
				strOpacity,
				(pen.Width * pointFactorX).ToString(CultureInfo.InvariantCulture),
				builder.ToString().TrimEnd()));
			
			if (transform != null)
			{
				if (transform.OffsetX != 0 || transform.OffsetY != 0)
				{
					stringBuilder.Append(string.Format(CultureInfo.InvariantCulture,
						@" transform=""matrix({0:0.######} {1:0.######} {2:0.######} {3:0.######} {4:0.######} {5:0.######})""",
						transform.Elements[0],
						transform.Elements[1],
						transform.Elements[2],
						transform.Elements[3],
						transform.Elements[4] * pointFactorX,
						transform.Elements[5] * pointFactorY));
				}
			}
			
			writer.WriteLine(string.Format(@"<polygon {0} />", stringBuilder.ToString()));
		}

		public void DrawString(string s, Font font, Brush brush, PointF pt)
		{
			DrawString(s, font, brush, pt.X, pt.Y);
		}

		/// <summary>
		/// Only the rectangle's top-left corner is used; the text is neither wrapped nor clipped to
		/// the rectangle.
		/// </summary>
		public void DrawString(string s, Font font, Brush brush, RectangleF rc)
		{
			DrawString(s, font, brush, rc.X, rc.Y);
		}

		public void DrawString(string s, Font font, Brush brush, PointF pt, StringFormat format)
		{
			DrawString(s, font, brush, pt.X, pt.Y, format);
		}

		public void DrawString(string s, Font font, Brush brush, RectangleF rc, StringFormat format)
		{
			DrawString(s, font, brush, rc.X, rc.Y, format);
		}

		public void DrawString(string s, Font font, Brush brush, float x, float y)
		{
			float pointFactorX = SvgDocument.PointFactor(pageUnit, dpiX);
			float pointFactorY = SvgDocument.PointFactor(pageUnit, dpiY);
			
			// The cast applies to font.Size alone, truncating it before the 72/dpiY scaling. For
			// example, size 10.5 at DpiY 96 gives 10 * 0.75 = 7.5. The size depends on DpiY only,
			// not on PageUnit.
			StringBuilder stringBuilder = new StringBuilder(string.Format(CultureInfo.InvariantCulture,
				@"font-family=""{0}"" font-size=""{1}""",
				HttpUtility.HtmlEncode(font.FontFamily.Name),
				((int)font.Size * (72 / dpiY)).ToString(CultureInfo.InvariantCulture)));
		
			if (font.Bold)
			{
				stringBuilder.Append(@" font-weight=""bold""");
			}
		
			if (font.Italic)
			{
				stringBuilder.Append(@" font-style=""italic""");
			}
		
			// Brushes other than SolidBrush add no fill attribute, which leaves the SVG default
			// fill.
			if (brush is SolidBrush)
			{
				SolidBrush b = (SolidBrush)brush;
				stringBuilder.Append(string.Format(
					@" fill=""{0}""",
					GetHexColor(b.Color)));
			}
		
			// The y value is moved down by font.Size before scaling, because an SVG text y marks
			// the baseline rather than the top of the text.
			stringBuilder.Append(string.Format(CultureInfo.InvariantCulture,
				@" x=""{0}"" y=""{1}""",
				x * pointFactorX,
				(y + font.Size) * pointFactorY));
		
			if (transform != null)
			{
				if (transform.OffsetX != 0 || transform.OffsetY != 0)
				{
					stringBuilder.Append(string.Format(CultureInfo.InvariantCulture,
						@" transform=""matrix({0:0.######} {1:0.######} {2:0.######} {3:0.######} {4:0.######} {5:0.######})""",
						transform.Elements[0],
						transform.Elements[1],
						transform.Elements[2],
						transform.Elements[3],
						transform.Elements[4] * pointFactorX,
						transform.Elements[5] * pointFactorY));
				}
			}
		
			// HtmlEncode escapes characters such as < and & so that neither the text nor the font
			// name can break the markup.
			writer.WriteLine(string.Format(@"<text {0}>{1}</text>", stringBuilder.ToString(), HttpUtility.HtmlEncode(s)));
		}

		/// <summary>
		/// Builds the same attributes as the overload without a format, then adds text-anchor taken
		/// from the format.
		/// </summary>
		public void DrawString(string s, Font font, Brush brush, float x, float y, StringFormat format)
		{
			float pointFactorX = SvgDocument.PointFactor(pageUnit, dpiX);
			float pointFactorY = SvgDocument.PointFactor(pageUnit, dpiY);
			
			StringBuilder stringBuilder = new StringBuilder(string.Format(CultureInfo.InvariantCulture,
				@"font-family=""{0}"" font-size=""{1}""",
				HttpUtility.HtmlEncode(font.FontFamily.Name),
				((int)font.Size * (72 / dpiY)).ToString(CultureInfo.InvariantCulture)));
		
			if (font.Bold)
			{
				stringBuilder.Append(@" font-weight=""bold""");
			}
		
			if (font.Italic)
			{
				stringBuilder.Append(@" font-style=""italic""");
			}
		
			if (brush is SolidBrush)
			{
				SolidBrush b = (SolidBrush)brush;
				stringBuilder.Append(string.Format(
					@" fill=""{0}""",
					GetHexColor(b.Color)));
			}
		
			stringBuilder.Append(string.Format(CultureInfo.InvariantCulture,
				@" x=""{0}"" y=""{1}""",
				x * pointFactorX,
				(y + font.Size) * pointFactorY));
		
			if (transform != null)
			{
				if (transform.OffsetX != 0 || transform.OffsetY != 0)
				{
					stringBuilder.Append(string.Format(CultureInfo.InvariantCulture,
						@" transform=""matrix({0:0.######} {1:0.######} {2:0.######} {3:0.######} {4:0.######} {5:0.######})""",
						transform.Elements[0],
						transform.Elements[1],
						transform.Elements[2],
						transform.Elements[3],
						transform.Elements[4] * pointFactorX,
						transform.Elements[5] * pointFactorY));
				}
			}

			// Only the horizontal Alignment is mapped to text-anchor. The format must not be null,
			// or this switch throws NullReferenceException.
			switch (format.Alignment)
			{
				case StringAlignment.Near:
					stringBuilder.Append(@" text-anchor=""start""");
					break;
				case StringAlignment.Center:
					stringBuilder.Append(@" text-anchor=""middle""");
					break;
				case StringAlignment.Far:
					stringBuilder.Append(@" text-anchor=""end""");
					break;
			}

			writer.WriteLine(string.Format(@"<text {0}>{1}</text>", stringBuilder.ToString(), HttpUtility.HtmlEncode(s)));
		}

		/// <summary>
		/// Position and size are scaled to points. The bytes must be in a format that
		/// Image.FromStream can load, or GetImageString throws.
		/// </summary>
		public void DrawImage(byte[] imageData, Rectangle rectangle)
		{
			float pointFactorX = SvgDocument.PointFactor(pageUnit, dpiX);
			float pointFactorY = SvgDocument.PointFactor(pageUnit, dpiY);
			
			string imageString = GetImageString(imageData);
			writer.WriteLine(string.Format(CultureInfo.InvariantCulture, @"<image x=""{0}"" y=""{1}"" width=""{2}"" height=""{3}"" xlink:href=""{4}"" />",
					rectangle.X * pointFactorX,
					rectangle.Y * pointFactorY,
					rectangle.Width * pointFactorX,
					rectangle.Height * pointFactorY,
					imageString));
		}

		public void DrawImage(byte[] imageData, Point point)
		{
			float pointFactorX = SvgDocument.PointFactor(pageUnit, dpiX);
			float pointFactorY = SvgDocument.PointFactor(pageUnit, dpiY);
			
			string imageString = GetImageString(imageData);
			// No width or height is written, so the renderer takes the size from the image itself.
			writer.WriteLine(string.Format(CultureInfo.InvariantCulture, @"<image x=""{0}"" y=""{1}"" xlink:href=""{2}"" />", 
				point.X * pointFactorX,
				point.Y * pointFactorY,
				imageString));
		}

		public void SetClip(GraphicsPath path)
		{
		}

		public void SetClip(Rectangle rect)
		{
		}

		public void SetClip(RectangleF rect)
		{
		}

		public void SetClip(Region region, CombineMode combineMode)
		{
		}

		public void SetClip(GraphicsPath path, CombineMode combineMode)
		{
		}

		public void SetClip(Rectangle rect, CombineMode combineMode)
		{
		}

		public void SetClip(RectangleF rect, CombineMode combineMode)
		{
		}
		
		/// <summary>
		/// Formats the color as lowercase #rrggbb; for example, Color.FromArgb(255, 0, 128) gives
		/// "#ff0080". Alpha is not included.
		/// </summary>
		private String GetHexColor(Color color)
		{
			return string.Format("#{0}{1}{2}", color.R.ToString("x2"), color.G.ToString("x2"), color.B.ToString("x2"));
		}

		/// <summary>
		/// Detects the format by loading the bytes. JPEG is the default when none of the checks
		/// match.
		/// </summary>
		private String GetImageString(Byte[] imageData)
		{
			string mimeType	= "image/jpeg";

			// The stream and image are disposed before the final return, which encodes the
			// caller's original imageData rather than the loaded Image.
			using (var imageStream = new MemoryStream(imageData))
			{
				using (Image image = Image.FromStream(imageStream))
				{
					if (image.RawFormat.Equals(ImageFormat.Gif))
					{
						mimeType = "image/gif";
					}
					else if (image.RawFormat.Equals(ImageFormat.Jpeg))
					{
						mimeType = "image/jpeg";
					}
					else if (image.RawFormat.Equals(ImageFormat.Bmp))
					{
						mimeType = "image/bmp";
					}
					else if (image.RawFormat.Equals(ImageFormat.Png))
					{
						mimeType = "image/png";
					}
					else if (image.RawFormat.Equals(ImageFormat.Emf))
					{
						// EMF is rasterized. The metafile is drawn onto a 32-bit ARGB bitmap of
						// its own Width by Height pixels, saved as PNG and returned at once, so
						// the EMF bytes themselves are not embedded.
						mimeType = "image/png";
						
						Metafile metafile = (Metafile)image;
						using (Image imageA = new Bitmap(metafile.Width, metafile.Height, PixelFormat.Format32bppArgb))
						{
							using (Graphics graphics = Graphics.FromImage(imageA))
							{
								// Pixel units make the destination rectangle match the bitmap's
								// pixel size exactly.
								graphics.PageUnit = GraphicsUnit.Pixel;
								graphics.DrawImage(metafile, new Rectangle(0, 0, metafile.Width, metafile.Height));
								
								System.Drawing.Imaging.ImageCodecInfo pngEncoder = GetEncoderInfo("image/png");
								using (MemoryStream stream = new MemoryStream())
								{
									imageA.Save(stream, pngEncoder, null);
									return "data:" + mimeType + ";base64," + Convert.ToBase64String(stream.ToArray());
								}
							}
						}
					}
					else if (image.RawFormat.Equals(ImageFormat.Wmf))
					{
						// WMF bytes are embedded unchanged with this MIME type.
						mimeType = "image/x-wmf";
					}
				}
			}
			
			// Every format other than EMF embeds the caller's bytes unchanged.
			return "data:" + mimeType + ";base64," + Convert.ToBase64String(imageData);
		}

		/// <summary>
		/// Searches linearly for an encoder whose MimeType matches exactly, and returns null when
		/// none does.
		/// </summary>
		private static System.Drawing.Imaging.ImageCodecInfo GetEncoderInfo(string mimeType)
		{
			int j;
			System.Drawing.Imaging.ImageCodecInfo[] encoders;
			encoders = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders();
			for (j = 0; j < encoders.Length; ++j)
			{
				if (encoders[j].MimeType == mimeType)
					return encoders[j];
			}
			return null;
		}

		/// <summary>
		/// Get image mime-type.
		/// </summary>
		/// <param name="imageBinary">The byte data of the image.</param>
		/// <returns>The mime-type of the image.</returns>
		private string GetImageMimeType(byte[] imageBinary)
		{
			//	convert byte array to memory stream
			MemoryStream ms = new MemoryStream(imageBinary);
			//	create new image from stream
			Image img = Image.FromStream(ms);
			//	default mime type
			string mimeType = "image/jpeg";
			//	check to see if raw format of image matches any know mime-type
			if (img.RawFormat.Equals(ImageFormat.Gif))
			{
				mimeType = "image/gif";
			}
			else if (img.RawFormat.Equals(ImageFormat.Jpeg))
			{
				mimeType = "image/jpeg";
			}
			else if (img.RawFormat.Equals(ImageFormat.Bmp))
			{
				mimeType = "image/bmp";
			}
			else if (img.RawFormat.Equals(ImageFormat.Png))
			{
				mimeType = "image/png";
			}
			else if (img.RawFormat.Equals(ImageFormat.Emf))
			{
				// Unlike GetImageString, this method only reports EMF and does not convert it.
				// Image.FromStream above throws ArgumentException when the bytes are not a
				// loadable image.
				mimeType = "image/x-emf";
			}
			else if (img.RawFormat.Equals(ImageFormat.Wmf))
			{
				mimeType = "image/x-wmf";
			}
			//	cleanup
			img.Dispose();
			ms.Close();
			ms.Dispose();
			img = null;
			return mimeType;
		}
	}
}
