using System;
using System.IO;
using System.IO.Compression;

namespace JalvoRia.Compression.Libs.zlib
{
  /// <summary>
  /// Reads a zip file entry by entry in minizip's manner (open, current entry info, open/read/close
  /// the current entry, go to the next), handing the work on to System.IO.Compression.
  /// Return codes: 0 = UNZ_OK, negative = error.
  /// </summary>
  internal class UnZip
  {
    internal const int UNZ_OK = 0;
    internal const int UNZ_END_OF_LIST_OF_FILE = -100;
    internal const int UNZ_ERRNO = -1;
    internal const int UNZ_PARAMERROR = -102;

    private FileStream fileStream;
    private ZipArchive archive;
    private int current;
    private Stream currentStream;

    internal bool unzOpen(string fileName)
    {
      try
      {
        fileStream = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read);
        archive = new ZipArchive(fileStream, ZipArchiveMode.Read);
        current = 0;
        return true;
      }
      catch (Exception)
      {
        unzClose();
        return false;
      }
    }

    internal int unzGetGlobalInfo(ref unz_global_info info)
    {
      if (archive == null)
        return UNZ_PARAMERROR;
      info.number_entry = (uint)archive.Entries.Count;
      info.size_comment = 0;
      return UNZ_OK;
    }

    /// <summary>Info and name of the current entry. Extra field and comment are not read.</summary>
    internal int unzGetCurrentFileInfo(ref unz_file_info fileInfo, ref string fileName, int fileNameBufferSize,
      byte[] extraField, int extraFieldBufferSize, ref string comment, int commentBufferSize)
    {
      if (archive == null)
        return UNZ_PARAMERROR;
      if (current >= archive.Entries.Count)
        return UNZ_END_OF_LIST_OF_FILE;
      ZipArchiveEntry e = archive.Entries[current];
      fileInfo.uncompressed_size = (uint)e.Length;
      fileInfo.compressed_size = (uint)e.CompressedLength;
      // The archive does not tell the method; an entry stored as it is has equal sizes.
      fileInfo.compression_method = (e.Length > 0 && e.CompressedLength == e.Length) ? 0u : 8u;
      fileInfo.dosDate = ToDosDate(e.LastWriteTime.DateTime);
      string name = e.FullName;
      if (fileNameBufferSize > 0 && name.Length > fileNameBufferSize)
        name = name.Substring(0, fileNameBufferSize);
      fileName = name;
      comment = "";
      return UNZ_OK;
    }

    internal int unzGoToNextFile()
    {
      if (archive == null)
        return UNZ_PARAMERROR;
      unzCloseCurrentFile();
      current++;
      if (current >= archive.Entries.Count)
        return UNZ_END_OF_LIST_OF_FILE;
      return UNZ_OK;
    }

    internal int unzOpenCurrentFile()
    {
      if (archive == null || current >= archive.Entries.Count)
        return UNZ_PARAMERROR;
      try
      {
        currentStream = archive.Entries[current].Open();
        return UNZ_OK;
      }
      catch (Exception)
      {
        return UNZ_ERRNO;
      }
    }

    /// <summary>Reads up to size bytes of the current entry into data; returns the count read.</summary>
    internal int unzReadCurrentFile(ref byte[] data, uint size)
    {
      if (currentStream == null)
        return UNZ_PARAMERROR;
      try
      {
        int total = 0;
        int want = (int)Math.Min(size, (uint)data.Length);
        while (total < want)
        {
          int n = currentStream.Read(data, total, want - total);
          if (n <= 0)
            break;
          total += n;
        }
        return total;
      }
      catch (Exception)
      {
        return UNZ_ERRNO;
      }
    }

    internal int unzCloseCurrentFile()
    {
      if (currentStream != null)
      {
        currentStream.Dispose();
        currentStream = null;
      }
      return UNZ_OK;
    }

    internal int unzClose()
    {
      unzCloseCurrentFile();
      if (archive != null)
      {
        archive.Dispose();
        archive = null;
      }
      if (fileStream != null)
      {
        fileStream.Dispose();
        fileStream = null;
      }
      return UNZ_OK;
    }

    internal static uint ToDosDate(DateTime t)
    {
      if (t.Year < 1980)
        t = new DateTime(1980, 1, 1);
      uint date = (uint)((t.Day & 0x1f) | ((t.Month & 0x0f) << 5) | (((t.Year - 1980) & 0x7f) << 9));
      uint time = (uint)(((t.Second / 2) & 0x1f) | ((t.Minute & 0x3f) << 5) | ((t.Hour & 0x1f) << 11));
      return (date << 16) | time;
    }
  }
}
