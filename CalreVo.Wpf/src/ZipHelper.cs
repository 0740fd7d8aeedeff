using System.IO;
using System.IO.Compression;
using System.Linq;

namespace CalreVo.Wpf
{
    public static class ZipHelper
    {
        //----------------------------------------------
        /// <summary>
        /// Zip a byte array to another byte.
        /// </summary>
        /// <param name="arrayToZip"></param>
        /// <returns>The zipped array</returns>
        public static byte[] Zip(byte[] arrayToZip)
        {
            using (var zippedStream = new MemoryStream())
            {
                using (var archive = new ZipArchive(zippedStream, ZipArchiveMode.Create, true))
                using (var file = archive.CreateEntry("data").Open())
                using (var oFichier = new MemoryStream(arrayToZip))
                {
                    oFichier.CopyTo(file);
                }
                return zippedStream.ToArray();
            }
        }

        //----------------------------------------------
        /// <summary>
        /// Unzip a byte zipped before with the <see cref="ZipHelper.Zip(byte[])"/> method.
        /// This method returns null if the archive holds no entry.
        /// </summary>
        /// <param name="zippedBuffer"></param>
        /// <returns>The unzipped array</returns>
        public static byte[] Unzip_ToByteArray(byte[] zippedBuffer)
        {
            using (var zippedStream = new MemoryStream(zippedBuffer))
            using (var archive = new ZipArchive(zippedStream))
            {
                ZipArchiveEntry fichier = archive.Entries.FirstOrDefault();

                if (fichier != null)
                {
                    using (Stream oFichier = fichier.Open())
                    using (var ms = new MemoryStream())
                    {
                        oFichier.CopyTo(ms);
                        return ms.ToArray();
                    }
                }

                return null;
            }
        }
    }
}
