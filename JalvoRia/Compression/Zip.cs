/*
 * Builds a zip file through a minizip-style call sequence over ZipArchive in Create mode. zipOpen
 * makes the file and archive, each zipOpenNewFileInZip creates an entry and keeps its write stream
 * in entryStream, zipWriteInFileInZip appends bytes to that stream, and zipClose finishes the
 * file. Starting a new entry or closing the archive first closes the open entry. Failures come
 * back as negative return codes instead of exceptions.
 */
using System;
using System.IO;
using System.IO.Compression;

namespace JalvoRia.Compression.Libs.zlib
{
  /// <summary>
  /// Writes a zip file entry by entry in minizip's manner (open, new entry, write, close entry,
  /// close), handing the work on to System.IO.Compression's deflate.
  /// </summary>
  internal class Zip
  {
    internal const int APPEND_STATUS_CREATE = 0;
    internal const int ZIP_OK = 0;
    internal const int ZIP_ERRNO = -1;
    internal const int ZIP_PARAMERROR = -102;
    internal const int Z_NO_COMPRESSION = 0;
    internal const int Z_DEFLATED = 8;

    private FileStream fileStream;
    private ZipArchive archive;
    private Stream entryStream;

    /// <summary>
    /// FileMode.Create truncates an existing file; if opening fails, the stream is released and the
    /// object stays closed.
    /// </summary>
    internal bool zipOpen(string fileName, int append)
    {
      try
      {
        fileStream = new FileStream(fileName, FileMode.Create, FileAccess.ReadWrite);
        archive = new ZipArchive(fileStream, ZipArchiveMode.Create);
        return true;
      }
      catch (Exception)
      {
        if (fileStream != null)
          fileStream.Dispose();
        fileStream = null;
        return false;
      }
    }

    /// <summary>
    /// Starts an entry. method 0 stores it, Z_DEFLATED compresses it (level 1 fastest, above 5
    /// smallest). The date is dosDate, else tmz_date.
    /// </summary>
    internal int zipOpenNewFileInZip(string name, zip_fileinfo zi, byte[] extrafield_local, uint size_extrafield_local,
      byte[] extrafield_global, uint size_extrafield_global, string comment, int method, int level)
    {
      if (archive == null || string.IsNullOrEmpty(name))
        return ZIP_PARAMERROR;
      // ZipArchive in Create mode refuses a new entry while an earlier one is still open, so the
      // previous entry stream is closed first.
      zipCloseFileInZip();
      // A nonzero method with level 6 to 9 gives Optimal; any lower level, including -1, gives
      // Fastest.
      CompressionLevel cl = method == 0 ? CompressionLevel.NoCompression
        : (level > 5 ? CompressionLevel.Optimal : CompressionLevel.Fastest);
      ZipArchiveEntry e = archive.CreateEntry(name, cl);
      e.LastWriteTime = EntryTime(zi);
      try
      {
        entryStream = e.Open();
      }
      catch (Exception)
      {
        return ZIP_ERRNO;
      }
      return ZIP_OK;
    }

    internal int zipWriteInFileInZip(byte[] buf, uint len)
    {
      if (entryStream == null)
        return ZIP_PARAMERROR;
      try
      {
        entryStream.Write(buf, 0, (int)len);
        return ZIP_OK;
      }
      catch (Exception)
      {
        return ZIP_ERRNO;
      }
    }

    internal int zipCloseFileInZip()
    {
      if (entryStream == null)
        return ZIP_OK;
      try
      {
        entryStream.Dispose();
        return ZIP_OK;
      }
      catch (Exception)
      {
        return ZIP_ERRNO;
      }
      finally
      {
        // Cleared even when Dispose throws, so later writes get ZIP_PARAMERROR instead of reaching
        // a failed entry.
        entryStream = null;
      }
    }

    internal int zipClose(string globalComment)
    {
      if (archive == null)
        return ZIP_PARAMERROR;
      try
      {
        zipCloseFileInZip();
        // The archive writes its central directory as it is disposed, so it goes before the file
        // stream.
        archive.Dispose();
        fileStream.Dispose();
        return ZIP_OK;
      }
      catch (Exception)
      {
        return ZIP_ERRNO;
      }
      finally
      {
        archive = null;
        fileStream = null;
      }
    }

    private static DateTimeOffset EntryTime(zip_fileinfo zi)
    {
      try
      {
        if (zi != null && zi.dosDate != 0)
        {
          // The high 16 bits hold the date (day in bits 0-4, month 5-8, years since 1980 in 9-15);
          // the low 16 hold the time with seconds halved, so a stored 29 gives 58 seconds.
          uint d = zi.dosDate >> 16, t = zi.dosDate & 0xffff;
          return new DateTime((int)(d >> 9) + 1980, (int)((d >> 5) & 0x0f), (int)(d & 0x1f),
            (int)(t >> 11), (int)((t >> 5) & 0x3f), (int)((t & 0x1f) * 2));
        }
        if (zi != null && zi.tmz_date.tm_mday != 0)
        {
          tm_zip tm = zi.tmz_date;
          // tm_mon counts from 0 and is raised by one; the year is held at 1980 or later and
          // seconds at 59 or less.
          return new DateTime(Math.Max(1980, (int)tm.tm_year), (int)tm.tm_mon + 1, (int)tm.tm_mday,
            (int)tm.tm_hour, (int)tm.tm_min, (int)Math.Min(59, tm.tm_sec));
        }
      }
      catch (ArgumentException)
      {
      }
      // Reached when no date is given, or when a field is out of range and the DateTime
      // constructor throws.
      return new DateTime(1980, 1, 1);
    }
  }
}
