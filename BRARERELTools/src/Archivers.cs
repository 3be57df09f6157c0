using System.IO;
using ICSharpCode.SharpZipLib.GZip;

namespace BRAREREL.Tools
{
    /// <summary>
    /// Класс реализующий поддержку архиваторов
    /// </summary>
    public sealed class Archivers
    {
        //buffer size used when reading the unpacked data
        private const int BUFFER_SIZE = 2048;

        /// <summary>
        /// Метод архивирует заданный массив байт алгоритмом GZip
        /// </summary>
        /// <param name="data">Данные</param>
        /// <returns>Массив байт</returns>
        public static byte[] GZip(byte[] data)
        {
            // The compressed bytes are taken only after Close, because the GZip trailer is written
            // when the stream is closed.
            MemoryStream ms = new MemoryStream();
            Stream s = new GZipOutputStream(ms);
            s.Write(data, 0, data.Length);
            s.Close();
            return ms.ToArray();
        }

        /// <summary>
        /// Метод разархивирует заданный архив алгоритмом GZip
        /// </summary>
        /// <param name="data">Данные</param>
        /// <returns>Массив байт</returns>
        public static byte[] UnGZip(byte[] data)
        {
            // Reads decompressed output in chunks of up to BUFFER_SIZE until Read returns 0. Input
            // that is not GZip throws from the library.
            int curSize = BUFFER_SIZE;
            byte[] buffer = new byte[BUFFER_SIZE];
            MemoryStream ms = new MemoryStream(data);
            MemoryStream ds = new MemoryStream();
            Stream s = new GZipInputStream(ms);

            while (true)
            {
                curSize = s.Read(buffer, 0, curSize);
                if (curSize <= 0) break;
                ds.Write(buffer, 0, curSize);
            }

            // The output has already been copied to ds before the input stream is closed.
            s.Close();
            return ds.ToArray();
        }


    }
}
