namespace JalvoRia.Compression.Libs.zlib
{
  /// <summary>Date and time of a zip entry, as minizip keeps it (tm_year is the full year, tm_mon 0-11).</summary>
  internal struct tm_zip
  {
    internal uint tm_sec;
    internal uint tm_min;
    internal uint tm_hour;
    internal uint tm_mday;
    internal uint tm_mon;
    internal uint tm_year;
  }

  /// <summary>What is known of a zip entry being written: its DOS date, else tmz_date.</summary>
  internal class zip_fileinfo
  {
    internal tm_zip tmz_date;
    internal uint dosDate;
    internal uint internal_fa;
    internal uint external_fa;
  }

  /// <summary>What is known of the zip entry being read.</summary>
  internal struct unz_file_info
  {
    internal uint version;
    internal uint compression_method;
    internal uint dosDate;
    internal uint compressed_size;
    internal uint uncompressed_size;
  }

  /// <summary>What is known of the whole zip file being read.</summary>
  internal struct unz_global_info
  {
    internal uint number_entry;
    internal uint size_comment;
  }
}
