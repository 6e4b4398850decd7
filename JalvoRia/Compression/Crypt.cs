using System;
using System.IO;
using NPOI.POIFS.Crypt;
using NPOI.POIFS.FileSystem;

namespace JalvoRia.Compression.Libs.zlib
{
  /// <summary>
  /// Opens a password-protected workbook (an OLE2 compound file with an encrypted package), handing
  /// the decryption on to NPOI's Agile/Standard decryptors.
  /// </summary>
  internal class Crypt
  {
    /// <summary>Writes the decrypted zip package to outFileName; false on a wrong password or a bad file.</summary>
    internal bool DecryptToPackage(string fileName, string outFileName, string password)
    {
      try
      {
        using (var input = new FileStream(fileName, FileMode.Open, FileAccess.Read))
        {
          var fs = new POIFSFileSystem(input);
          var info = new EncryptionInfo(fs);
          Decryptor decryptor = Decryptor.GetInstance(info);
          if (!decryptor.VerifyPassword(password))
            return false;
          using (Stream data = decryptor.GetDataStream(fs))
          using (var output = new FileStream(outFileName, FileMode.Create, FileAccess.Write))
          {
            data.CopyTo(output);
          }
          return true;
        }
      }
      catch (Exception)
      {
        return false;
      }
    }
  }
}
