using System.IO;
using System.Text;
using System.Security.Cryptography;
using BlowfishNET.JavaInterop;

namespace BRAREREL.Tools
{
    /// <summary>
    ///  Класс реализующий функции безопасности
    /// </summary>
    public sealed class Security
    {
        //buffer size used when reading the decrypted data
        private const int BUFFER_SIZE = 2048;

        /// <summary>
        /// Метод шифрует заданные данные алгоритмом BlowFish 
        /// </summary>
        /// <param name="data">Данные</param>
        /// <param name="key">Ключ</param>
        /// <returns>Массив байт</returns>
        public static byte[] BlowFishEncode( string data, byte[] key )
        {
            // The text is encoded as UTF-16 (Encoding.Unicode), so decrypted output must be
            // decoded the same way to give back the string.
            return BlowFishEncode( Encoding.Unicode.GetBytes(data), key);
        }

        /// <summary>
        /// Метод шифрует заданные данные алгоритмом BlowFish 
        /// </summary>
        /// <param name="data">Данные</param>
        /// <param name="key">Ключ</param>
        /// <returns>Массив байт</returns>
        public static byte[] BlowFishEncode(byte[] data, byte[] key)
        {
            // The ciphertext is read only after the Blowfish stream is closed, because closing it
            // flushes the last bytes into ms.
            MemoryStream ms = new MemoryStream();
            // The whole key array is used as the Blowfish key.
            BlowfishStream s  = BlowfishStream.Create(ms, BlowfishStreamMode.WRITE, key, 0, key.Length);
            s.Write(data, 0, data.Length);
            s.Close();
            return ms.ToArray();
        }

        /// <summary>
        /// Метод расшифровывает заданные данные алгоритмом BlowFish 
        /// </summary>
        /// <param name="data">Данные</param>
        /// <param name="key">Ключ</param>
        /// <returns>Массив байт</returns>
        public static byte[] BlowFishDecode(byte[] data, byte[] key)
        {
            // Reads decrypted output in chunks of up to BUFFER_SIZE until Read returns 0.
            int curSize = BUFFER_SIZE;
            byte[] buffer = new byte[BUFFER_SIZE];
            MemoryStream ms = new MemoryStream(data);    // source stream
            MemoryStream ds = new MemoryStream();        // destination stream
            BlowfishStream s = BlowfishStream.Create(ms, BlowfishStreamMode.READ, key, 0, key.Length);
            while (true)
            {
                curSize = s.Read(buffer, 0, curSize);
                if (curSize <= 0) break;
                ds.Write(buffer, 0, curSize);
            }
            // The decrypted bytes are already in ds, so closing the cipher stream first does not
            // affect the result.
            s.Close();
            return ds.ToArray();
        }

        /// <summary>
        /// Метод генерирует MD5 хеш код по заданному массиву байт
        /// </summary>
        /// <param name="data">Данные</param>
        /// <returns>HEX значение кода</returns>
        public static string md5HashCode(byte[] data)
        {
            // Returns 32 lowercase hex characters, 16 bytes of MD5 in BytesToHexStr format.
            MD5 md5 = new MD5CryptoServiceProvider();
            return Converters.BytesToHexStr(md5.ComputeHash(data));
        }

    }
}
