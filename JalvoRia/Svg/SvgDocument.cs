/*
 * Holds the pages of an SVG document and the SVG version stamped onto each page when it is
 * created. Pages come only from the two CreatePage overloads, which add them to a list that the
 * document later disposes. Two internal static helpers serve the drawing code: PointFactor turns a
 * GDI+ unit into a multiplier to points, and GetGZip compresses a byte buffer with gzip.
 */
#region using directives

using System;
using System.CodeDom.Compiler;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.IO.Compression;
using System.Resources;
#endregion

namespace JalvoRia.Svg
{
	/// <summary>
	/// SVG 文書クラスです
	/// </summary>
	public class SvgDocument : IDisposable
	{
		//=====================================================================
		// 定数
		//---------------------------------------------------------------------
		private const int POINTS_PER_INCH = 72;

		//=====================================================================
		// フィールド
		//---------------------------------------------------------------------
		/// <summary>
		/// Disposeメソッドの呼び出しの有無
		/// </summary>
		protected bool		disposed = false;

		/// <summary>
		/// The document owns these pages, and Dispose disposes each one in this list.
		/// </summary>
		private List<SvgPage>	svgPages = new List<SvgPage>();
		
		private float version = 1.1f;

		//=====================================================================
		// コンストラクタ
		//---------------------------------------------------------------------
		/// <summary>
		/// コンストラクタ
		/// </summary>
		public SvgDocument()
		{
		}

		//=====================================================================
		// メソッド
		//---------------------------------------------------------------------
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Pages are disposed only on the explicit path, when disposing is true. The flag makes any
		/// repeated call do nothing.
		/// </summary>
		protected virtual void Dispose(bool disposing)
		{
			if (!this.disposed)
			{
				if (disposing)
				{
					foreach (SvgPage svgPage in svgPages) svgPage.Dispose();
				}
				this.disposed = true;   
			}
		}

		/// <summary>
		/// This overload sets Version after construction, while the sized overload passes it to the
		/// constructor. Both register the page so that Dispose reaches it.
		/// </summary>
		public SvgPage CreatePage()
		{
			SvgPage page = new SvgPage();
			page.Version = version;
			svgPages.Add(page);
			return page;
		}

		public SvgPage CreatePage(float width, float height)
		{
			SvgPage page = new SvgPage(width, height, version);
			svgPages.Add(page);
			return page;
		}

		//=====================================================================
		// プロパティ
		//---------------------------------------------------------------------
		public List<SvgPage> Pages
		{
			// Returns the live list, so a page added to it directly skips the version stamp but is
			// still disposed with the document.
			get
			{
				return svgPages;
			}
		}

		public float Version
		{
			get
			{
				return version;
			}
			// Only pages created after this call receive the new value. This setter does not touch
			// pages already in the list.
			set
			{
				version = value;
			}
		}

		//=====================================================================
		// implementation
		//---------------------------------------------------------------------
		internal static float PointFactor(GraphicsUnit unit, double dpi)
		{
			float pointFactor = 0f;
			
			// Gives the multiplier from one unit to points. Inch gives 72, Millimeter gives
			// 72/25.4 (about 2.835) and Pixel gives 72/dpi (0.75 at 96 dpi). Point and any other
			// unlisted unit give 1.
			switch (unit)
			{
				case GraphicsUnit.Display:
					pointFactor = 0.72f;
					break;
				case GraphicsUnit.Document:
					pointFactor = 0.24f;
					break;
				case GraphicsUnit.Inch:
					pointFactor = 72f;
					break;
				case GraphicsUnit.Millimeter:
					pointFactor = 72f / 25.4f;
					break;
				case GraphicsUnit.Pixel:
					pointFactor = 72f / (float)dpi;
					break;
				default:
					pointFactor = 1f;
					break;
			}  
			return pointFactor;	
		}
		
		internal static Byte[] GetGZip(Byte[] bytes)
		{
			using (MemoryStream ms = new MemoryStream())
			{
				using (GZipStream gz = new GZipStream(ms, CompressionMode.Compress))
				{
					gz.Write(bytes, 0, bytes.Length);
				}
				// ToArray runs only after the gzip stream has been disposed, because only then
				// have the compressed data and the gzip trailer been fully written to ms.
				return ms.ToArray();
			}
		}
	}
}
