using System;
using System.Drawing;
using System.IO;

namespace JalvoRia.VBReport
{
	/// <summary>
	/// The Document's work data: cell and shape records (ints, longs and TextInfo blocks) written at
	/// the end and read back at a recorded position. A TextInfo block is its count followed by each
	/// TextInfo. Kept in a file (Independency) or in memory.
	/// </summary>
	public class WorkStream
	{
		private Stream stream;
		private BinaryWriter writer;
		private BinaryReader reader;
		private bool written;

		public WorkStream()
		{
			Open(new MemoryStream());
		}

		public WorkStream(string fileName, FileMode mode, FileAccess access)
		{
			Open(new FileStream(fileName, mode, access));
		}

		private void Open(Stream s)
		{
			stream = s;
			writer = new BinaryWriter(s, System.Text.Encoding.UTF8);
			reader = new BinaryReader(s, System.Text.Encoding.UTF8);
		}

		public void Close()
		{
			if (stream != null)
			{
				FlushWritten();
				stream.Dispose();
				stream = null;
			}
		}

		/// <summary>Flushes written data before a seek or a read (only then: a flush drops what was read ahead).</summary>
		private void FlushWritten()
		{
			if (written)
			{
				writer.Flush();
				written = false;
			}
		}

		public long Seek(long offset, SeekOrigin origin)
		{
			FlushWritten();
			return stream.Seek(offset, origin);
		}

		public void Write(int data)
		{
			writer.Write(data);
			written = true;
		}

		public void Write(long data)
		{
			writer.Write(data);
			written = true;
		}

		public void Read(ref int data)
		{
			FlushWritten();
			data = reader.ReadInt32();
		}

		public void Read(ref long data)
		{
			FlushWritten();
			data = reader.ReadInt64();
		}

		public void WriteTextInfo(TextInfo[] textInfo)
		{
			writer.Write(textInfo.Length);
			foreach (TextInfo ti in textInfo)
			{
				TextInfo t = ti ?? TextInfo.Blank;
				writer.Write(t.type);
				writer.Write(t.fontName ?? "");
				writer.Write(t.fontPoint);
				writer.Write(t.fontColor);
				writer.Write(t.fontStyle);
				writer.Write(t.fontULine);
				writer.Write(t.isEmpty);
				writer.Write(t.textColor.ToArgb());
				writer.Write(t.text ?? "");
			}
			written = true;
		}

		/// <summary>Reads the count of the TextInfo block at the current position.</summary>
		public int GetTextInfoCount()
		{
			FlushWritten();
			return reader.ReadInt32();
		}

		/// <summary>Reads textInfo.Length TextInfo entries following a count read by GetTextInfoCount.</summary>
		public void ReadTextInfo(TextInfo[] textInfo)
		{
			FlushWritten();
			for (int i = 0; i < textInfo.Length; i++)
			{
				TextInfo t = new TextInfo();
				t.type = reader.ReadInt32();
				t.fontName = reader.ReadString();
				t.fontPoint = reader.ReadDouble();
				t.fontColor = reader.ReadInt32();
				t.fontStyle = reader.ReadInt32();
				t.fontULine = reader.ReadInt32();
				t.isEmpty = reader.ReadBoolean();
				t.textColor = Color.FromArgb(reader.ReadInt32());
				t.text = reader.ReadString();
				textInfo[i] = t;
			}
		}
	}
}
