using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using NPOI.HSSF.UserModel;

namespace JalvoRia.VBReport.Xls
{
	/// <summary>
	/// The report stream: a file to which a report appends its book (a whole .xls workbook) and one
	/// record per page (the book's place and the page's sheet name, UTF-8, tab separated).
	/// </summary>
	public partial class XlsCore
	{
		/// <summary>The file SaveReportFile writes for the report stream streamFile.</summary>
		public static string ReportFileNameOf(string streamFile)
		{
			return Path.ChangeExtension(streamFile, ".page.xls");
		}

		/// <summary>Appends the whole book to the report stream; offset and size tell where it lies.</summary>
		public ErrorNo BackupBookData(string streamFile, ref long offset, ref int size)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			try
			{
				using (MemoryStream ms = new MemoryStream())
				{
					workbook.Write(ms);
					offset = Append(streamFile, ms.ToArray());
					size = (int)ms.Length;
				}
			}
			catch (Exception)
			{
				return errorNo = ErrorNo.SaveStream;
			}
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Appends a page record (a sheet of the book at bookOffset) to the report stream.</summary>
		public ErrorNo BackupSheetData(string streamFile, long bookOffset, int bookSize, string sheetName, ref long offset, ref int size)
		{
			if (!IsValid())
			{
				return errorNo = ErrorNo.NotOpen;
			}
			if (string.IsNullOrEmpty(sheetName))
			{
				return errorNo = ErrorNo.Param;
			}
			try
			{
				byte[] record = Encoding.UTF8.GetBytes(bookOffset + "\t" + bookSize + "\t" + sheetName);
				offset = Append(streamFile, record);
				size = record.Length;
			}
			catch (Exception)
			{
				return errorNo = ErrorNo.SaveStream;
			}
			return errorNo = ErrorNo.Normal;
		}

		private static long Append(string file, byte[] data)
		{
			using (FileStream fs = new FileStream(file, FileMode.Append, FileAccess.Write))
			{
				long offset = fs.Position;
				fs.Write(data, 0, data.Length);
				return offset;
			}
		}

		private byte[] ReadStream(long offset, int size)
		{
			using (FileStream fs = new FileStream(streamFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
			{
				byte[] buf = new byte[size];
				fs.Seek(offset, SeekOrigin.Begin);
				int read = 0;
				while (read < size)
				{
					int n = fs.Read(buf, read, size - read);
					if (n <= 0)
					{
						throw new EndOfStreamException();
					}
					read += n;
				}
				return buf;
			}
		}

		/// <summary>Opens the report stream streamFile.</summary>
		public ErrorNo OpenStream(string streamFile)
		{
			if (!IsValid())
			{
				return errorNo = ErrorNo.NotOpen;
			}
			if (string.IsNullOrEmpty(streamFile) || !File.Exists(streamFile))
			{
				return errorNo = ErrorNo.Stream;
			}
			streamFileName = streamFile;
			restoredSheets.Clear();
			return errorNo = ErrorNo.Normal;
		}

		public ErrorNo CloseStream()
		{
			if (!IsValid())
			{
				return errorNo = ErrorNo.NotOpen;
			}
			streamFileName = null;
			restoredSheets.Clear();
			if (workbook != null)
			{
				workbook.Close();
				workbook = null;
			}
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Loads the book kept in the report stream at offset.</summary>
		public ErrorNo RestoreBookData(long offset, int size)
		{
			if (!IsValid() || streamFileName == null)
			{
				return errorNo = ErrorNo.NotOpen;
			}
			try
			{
				HSSFWorkbook book = LoadBook(offset, size);
				if (workbook != null)
				{
					workbook.Close();
				}
				workbook = book;
				sheetNo = 0;
				varNameCache.Clear();
				readCells = null;
			}
			catch (Exception)
			{
				return errorNo = ErrorNo.Stream;
			}
			return errorNo = ErrorNo.Normal;
		}

		private HSSFWorkbook LoadBook(long offset, int size)
		{
			using (MemoryStream ms = new MemoryStream(ReadStream(offset, size)))
			{
				return new HSSFWorkbook(ms);
			}
		}

		private string[] ReadSheetRecord(long offset, int size)
		{
			string[] parts = Encoding.UTF8.GetString(ReadStream(offset, size)).Split(new[] { '\t' }, 3);
			if (parts.Length != 3)
			{
				throw new InvalidDataException();
			}
			return parts;
		}

		/// <summary>Takes the page record at offset as page index of the book to be saved.</summary>
		public ErrorNo RestoreSheetData(long offset, int size, int index)
		{
			if (!IsValid() || streamFileName == null || workbook == null)
			{
				return errorNo = ErrorNo.NotOpen;
			}
			try
			{
				string name = ReadSheetRecord(offset, size)[2];
				if (SheetNo2(name) < 0)
				{
					return errorNo = ErrorNo.NotSheet;
				}
				restoredSheets.Add(new KeyValuePair<int, string>(index, name));
			}
			catch (Exception)
			{
				return errorNo = ErrorNo.Stream;
			}
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Saves the restored book with only the restored pages, in page order, to fileName.</summary>
		public ErrorNo SaveRestoreData(string fileName)
		{
			if (!IsValid() || workbook == null)
			{
				return errorNo = ErrorNo.NotOpen;
			}
			restoredSheets.Sort((a, b) => a.Key.CompareTo(b.Key));
			List<string> keep = new List<string>();
			foreach (KeyValuePair<int, string> kv in restoredSheets)
			{
				keep.Add(kv.Value);
			}
			ErrorNo e = KeepSheets(workbook, keep);
			if (e != ErrorNo.Normal)
			{
				return errorNo = e;
			}
			return SaveBook(fileName);
		}

		/// <summary>Writes the page at offset, alone in its book, to ReportFileNameOf(stream).</summary>
		public ErrorNo SaveReportFile(long offset, int size)
		{
			if (!IsValid() || streamFileName == null)
			{
				return errorNo = ErrorNo.NotOpen;
			}
			try
			{
				string[] rec = ReadSheetRecord(offset, size);
				using (HSSFWorkbook book = LoadBook(long.Parse(rec[0]), int.Parse(rec[1])))
				{
					ErrorNo e = KeepSheets(book, new List<string> { rec[2] });
					if (e != ErrorNo.Normal)
					{
						return errorNo = e;
					}
					using (FileStream fs = new FileStream(ReportFileNameOf(streamFileName), FileMode.Create, FileAccess.Write))
					{
						book.Write(fs);
					}
				}
			}
			catch (Exception)
			{
				return errorNo = ErrorNo.Write;
			}
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Removes every sheet not named in keep and orders the rest as keep lists them.</summary>
		private static ErrorNo KeepSheets(HSSFWorkbook book, List<string> keep)
		{
			if (keep.Count == 0)
			{
				return ErrorNo.NoData;
			}
			for (int i = book.NumberOfSheets - 1; i >= 0; i--)
			{
				string name = book.GetSheetName(i);
				if (!keep.Exists(k => string.Compare(k, name, StringComparison.OrdinalIgnoreCase) == 0))
				{
					book.RemoveSheetAt(i);
				}
			}
			for (int i = 0; i < keep.Count; i++)
			{
				int at = book.GetSheetIndex(keep[i]);
				if (at < 0)
				{
					return ErrorNo.NotSheet;
				}
				if (at != i)
				{
					book.SetSheetOrder(keep[i], i);
				}
			}
			book.SetActiveSheet(0);
			book.SetSelectedTab(0);
			return ErrorNo.Normal;
		}
	}
}
