using System;
using System.Text;

namespace BRAREREL.Tools
{
	/// <summary>
    /// Класс реализующий поддержку конвертаций
	/// </summary>
	public sealed class Converters
    {
        private static readonly char[] HEX_TAB = 
        { 
            '0', '1', '2', '3', '4', '5', '6', '7', '8', '9', 'a', 'b', 'c', 'd', 'e', 'f' 
        };
        #region Конвертиране

        /// <summary>
        /// Метод реализующий конвертирование массива двух байт в целое беззнаковое число
        /// </summary>
        /// <param name="data">Массив</param>
        /// <param name="index">Ссылка на текущую позицию последнего считанного объекта</param>
        /// <returns></returns>
        public static ushort BytesToUShort(byte[] data, ref uint index)
        {
			// Big-endian: the first byte is the high byte. Example: {0x12, 0x34} gives 0x1234. The
			// index moves forward by 2 and must leave two bytes in range.
			return (ushort)((data[index++] << 8) | (data[index++]));
        }


        /// <summary>
        /// Метод реализующий конвертирование массива двух байт в целое беззнаковое число
        /// </summary>
        /// <param name="data">Массив байт</param>
        /// <returns>Целое число</returns>
        public static ushort BytesToUShort(byte[] data)
        {
            // Reads from the start of the array. Extra bytes are ignored and fewer than 2 throw.
            uint index = 0;
            return BytesToUShort(data, ref index);
        }
        /// <summary>
        /// Метод реализующий конвертирование целого беззнакового числа в массив байт
        /// </summary>
        /// <param name="data">Число</param>
        /// <returns></returns>
        public static byte[] UShortToBytes(ushort data)
        {
            // Big-endian layout: 0x1234 becomes {0x12, 0x34}. This is the reverse of
            // BytesToUShort.
            byte[] buf = new byte[2];
            buf[0] = (byte)((data & 0xFF00) >> 8);
            buf[1] = (byte)(data & 0x00FF);
            return buf;
        }
        /// <summary>
        /// Метод реализующий конвертирование целого беззнакового числа в массив байт
        /// </summary>
        /// <param name="data"></param>
        /// <param name="array"></param>
        /// <param name="index">Ссылка на текущую позицию последнего записанного объекта</param>
        public static void UShortToBytes(ushort data, byte[] array, ref uint index)
        {
            // Writes 2 bytes at index and moves index forward by 2. The array must have room for
            // them.
            byte[] buf = UShortToBytes(data);
            array[index++] = buf[0];
            array[index++] = buf[1];
        }

        /// <summary>
        /// Метод реализующий конвертирование целого беззнакового числа в массив байт
        /// </summary>
        /// <param name="data"></param>
        /// <param name="array"></param>
        public static void UShortToBytes(ushort data, byte[] array)
        {
            uint index = 0;
            UShortToBytes(data, array, ref index);
        }

        /// <summary>
        /// Метод реализующий конвертирование массива четырех байт в целое беззнаковое число
        /// </summary>
        /// <param name="data">Массив</param>
        /// <param name="index">Ссылка на текущую позицию последнего считанного объекта</param>
        /// <returns></returns>
        public static uint BytesToUInt(byte[] data, ref uint index)
        {
			// Big-endian. Example: {0x01, 0x02, 0x03, 0x04} gives 0x01020304. The index moves
			// forward by 4. The int shift of the first byte is recast to uint, so values of 0x80
			// and above in the first byte keep their bit pattern.
			return (uint)((data[index++] << 24) | (data[index++] << 16) | (data[index++] << 8) | (data[index++]));
        }
        /// <summary>
        /// Метод реализующий конвертирование массива четырех байт в целое беззнаковое число
        /// </summary>
        /// <param name="data">Массив</param>
        /// <returns></returns>
        public static uint BytesToUInt(byte[] data)
        {
            uint index = 0;
            return BytesToUInt(data, ref index);
        }
        
        /// <summary>
        /// Метод реализующий конвертирование целого беззнакового числа в массив байт
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        public static byte[] UIntToBytes(uint data)
        {
            // Big-endian layout: 0x01020304 becomes {0x01, 0x02, 0x03, 0x04}. This is the reverse
            // of BytesToUInt.
            byte[] buf = new byte[4];
            buf[0] = (byte)((data & 0xFF000000) >> 24);
            buf[1] = (byte)((data & 0x00FF0000) >> 16);
            buf[2] = (byte)((data & 0x0000FF00) >> 8);
            buf[3] = (byte)((data & 0x000000FF));
            return buf;
        }
        
        /// <summary>
        /// Метод реализующий конвертирование целого беззнакового числа в массив байт
        /// </summary>
        /// <param name="data"></param>
        /// <param name="array"></param>
        /// <param name="index">Ссылка на текущую позицию последнего записанного объекта</param>
        public static void UIntToBytes(uint data, byte[] array, ref uint index)
        {
            // Writes 4 bytes at index and moves index forward by 4.
            byte[] buf = UIntToBytes(data);
			array[index++] = buf[0];
			array[index++] = buf[1];
			array[index++] = buf[2];
			array[index++] = buf[3];
        }

        /// <summary>
        /// Метод реализующий конвертирование целого беззнакового числа в массив байт
        /// </summary>
        /// <param name="data"></param>
        /// <param name="array"></param>
        public static void UIntToBytes(uint data, byte[] array)
        {
            uint index = 0;
            UIntToBytes(data, array, ref index);
        }

        /// <summary>
        /// Метод копирует одну последовательность байт в другую
        /// </summary>
        /// <param name="src">Источник</param>
        /// <param name="dst">Назначение</param>
        /// <param name="dst_index">Ссылка на текущую позицию последнего записанного объекта</param>
        public static void BytesToBytes(byte[] src, byte[] dst, ref uint dst_index)
        {
            // Copies all of src into dst starting at dst_index and moves dst_index past them. dst
            // must have src.Length free bytes.
            for (int i = 0; i < src.Length; i++)
            {
                dst[dst_index++] = src[i];
            }
        }

        /// <summary>
        /// Метод копирует одну последовательность байт в другую
        /// </summary>
        /// <param name="src">Источник</param>
        /// <param name="dst">Назначение</param>
        /// <param name="src_index">Ссылка на текущую позицию последнего скопированного объекта</param>
        public static void BytesToBytes(byte[] src, ref uint src_index, byte[] dst)
        {
            // Fills all of dst from src starting at src_index and moves src_index forward by
            // dst.Length.
            for (int i = 0; i < dst.Length; i++)
            {
                dst[i] = src[src_index++];
            }
        }

        #endregion

        #region Conversions

        /// <summary>
        /// Метод определяющий является ли заданный объект числом
        /// </summary>
        /// <param name="Value">Объект</param>
        /// <returns>true - если является, false - не является</returns>
        public static bool IsNumeric(object Value)
        {
            try
            {
                // Parses with the current culture, so "1,5" counts as numeric only where ',' is
                // the decimal separator. A null Value throws inside the try and gives false.
                double.Parse(Value.ToString());
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Метод определяющий является ли заданный объект числом целого типа
        /// </summary>
        /// <param name="Value">Объект</param>
        /// <returns>true - если является, false - не является</returns>
        public static bool IsInteger(object Value)
        {
            try
            {
                // Accepts anything in the long range, not only the int range.
                long.Parse(Value.ToString());
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Метод определяющий является ли заданный объект пустой строкой
        /// </summary>
        /// <param name="Value">Объект</param>
        /// <returns>true - пустая строка, false - не является пустой строкой</returns>
        public static bool IsEmptyString(object Value)
        {
            try
            {
                // DBNull, null and whitespace-only text all count as empty. Checking DBNull first
                // covers the case where its ToString is not empty.
                return Convert.IsDBNull(Value) || Value == null || Value.ToString().Trim() == string.Empty;
            }
            catch
            {
                return true;
            }
        }

        /// <summary>
        /// Метод определяющий является ли заданный объект пустой строкой
        /// </summary>
        /// <param name="Value">Объект</param>
        /// <returns>true - пустая строка, false - не является пустой строкой</returns>
        public static bool IsEmptyString(string Value)
        {
            // Whitespace-only text counts as empty. The DBNull check never matches a string.
            return Value == null || Convert.IsDBNull(Value) || Value.Trim() == "";
        }

        /// <summary>
        /// Метод определяющий является ли заданный объект датой
        /// </summary>
        /// <param name="Value">Объект</param>
        /// <returns>true - дата, false - не является датой</returns>
        public static bool IsTimeSpan(object Value)
        {
            try
            {
                // Parses as a TimeSpan, not a date, using the current culture. Null gives false.
                TimeSpan.Parse(Value.ToString());
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Метод конвертирует заданный объект в строку
        /// </summary>
        /// <param name="value">Объект</param>
        /// <param name="defValue">Значение по умолчанию</param>
        /// <returns>Строка</returns>
        public static string ToString(object value, string defValue)
        {
            // Both null and DBNull give the default, which is why this is safe for database field
            // values.
            if (value != null && !Convert.IsDBNull(value))
                return value.ToString();
            else
                return defValue;
        }

        /// <summary>
        /// Метод конвертирует заданный объект в строку
        /// </summary>
        /// <param name="value">Объект</param>
        /// <returns>Строка</returns>
        public static string ToString( object value )
        {
            return ToString(value, "");
        }

        /// <summary>
        /// Метод конвертирует заданный объект в boolean
        /// </summary>
        /// <param name="value">Объект</param>
        /// <param name="defValue">Значение по умолчанию</param>
        /// <returns>Объект типа boolean</returns>
        public static bool ToBool(object value, bool defValue)
        {
            // This is a direct unbox, not a conversion: a non-bool value such as "true" or 1
            // throws InvalidCastException.
            if (value != null && !Convert.IsDBNull(value)) return (bool)value;
            return defValue;
        }

        /// <summary>
        /// Метод конвертирует заданный объект в boolean
        /// </summary>
        /// <param name="value">Объект</param>
        /// <returns>Объект типа boolean</returns>
        public static bool ToBool(object value)
        {
            return ToBool(value, false);
        }

        /// <summary>
        /// Метод конвертирует заданный объект в целое число
        /// </summary>
        /// <param name="value">Объект</param>
        /// <param name="defValue">Значение по умолчанию</param>
        /// <returns>Целое число</returns>
        public static int ToInt(object value, int defValue)
        {
            // Validation uses the long range, so a value outside the int range also gives the
            // default. Both use the current culture.
            if (IsInteger(value) && int.TryParse(value.ToString(), out int result))
                return result;
            else 
                return defValue;
        }

        /// <summary>
        /// Метод конвертирует заданный объект в целое число
        /// </summary>
        /// <param name="value">Объект</param>
        /// <returns>Целое число</returns>
        public static int ToInt(object value)
        {
            return ToInt(value, 0);
        }

        /// <summary>
        /// Метод конвертирует заданный объект в целое число
        /// </summary>
        /// <param name="value">Объект</param>
        /// <param name="defValue">Значение по умолчанию</param>
        /// <returns>Целое число</returns>
        public static long ToLong(object value, long defValue)
        {
            // Null and DBNull give the default. Non-numeric text is passed to long.Parse, which
            // throws.
            if (value != null && !Convert.IsDBNull(value))
                return long.Parse(value.ToString());
            else 
                return defValue;
        }

        /// <summary>
        /// Метод конвертирует заданый объект в целое число
        /// </summary>
        /// <param name="value">Объект</param>
        /// <returns>Целое число</returns>
        public static long ToLong(object value)
        {
            return ToLong(value, 0);
        }

        /// <summary>
        /// Метод реализующий конвертирование заданного объекта во float
        /// </summary>
        /// <param name="value">Объект</param>
        /// <param name="defValue">Значение по умолчанию</param>
        /// <returns>Числовое значение</returns>
        public static float ToFloat(object value, float defValue)
        {
            // Parsed with the current culture, the same as the check in IsNumeric. A value
            // outside the float range gives the default.
            if (IsNumeric(value) && float.TryParse(value.ToString(), out float result))
                return result;
            else 
                return defValue;
        }

        /// <summary>
        /// Метод реализующий конвертирование заданного объекта во float
        /// </summary>
        /// <param name="value">Объект</param>
        /// <returns>Числовое значение</returns>
        public static float ToFloat(object value)
        {
            return ToFloat(value, 0.0f);
        }

        /// <summary>
        /// Метод реализующий конвертирование зданного объекта во double
        /// </summary>
        /// <param name="value">Объект</param>
        /// <param name="defValue">Значение по умолчанию</param>
        /// <returns>Числовое значение</returns>
        public static double ToDouble(object value, double defValue)
        {
            if (IsNumeric(value))
                return double.Parse(value.ToString());
            else
                return defValue;
        }

        /// <summary>
        /// Метод реализующий конвертирование зданного объекта во double
        /// </summary>
        /// <param name="value">Объект</param>
        /// <returns>Числовое значение</returns>
        public static double ToDouble(object value)
        {
            return ToDouble(value, 0.0d);
        }

        /// <summary>
        /// Метод реализующий конвертирования объекта произвольного типа в System.TimeSpan
        /// </summary>
        /// <param name="value">Объект</param>
        /// <param name="defValue">Значение по умолчанию</param>
        /// <returns>Время</returns>
        public static TimeSpan ToTimeSpan(object value, TimeSpan defValue)
        {
            // Only text accepted by IsTimeSpan reaches TimeSpan.Parse, so this never throws.
            // Anything else gives the default.
            if (IsTimeSpan(value))
                return TimeSpan.Parse(value.ToString());
            else 
                return defValue;
        }

        /// <summary>
        /// Метод реализующий конвертирования объекта произвольного типа в System.TimeSpan
        /// </summary>
        /// <param name="value">Объект</param>
        /// <returns>Время</returns>
        public static TimeSpan ToTimeSpan(object value)
        {
            return ToTimeSpan(value, TimeSpan.Zero);
        }

        /// <summary>
        /// Метод реализующий конвертирования объекта в Guid
        /// </summary>
        /// <param name="Value">Значение</param>
        /// <param name="DefValue">Значение по умолчанию</param>
        /// <returns>Guid</returns>
        public static Guid ToGuid(object Value, Guid DefValue)
        {
            try
            {
                // Null and DBNull give the default. Any text Guid cannot parse also gives the
                // default through the catch.
                return Convert.IsDBNull(Value) || (Value == null) ? DefValue : new Guid(Value.ToString());
            }
            catch (Exception)
            {
                return DefValue;
            }
        }

        /// <summary>
        /// Метод реализующий конвертирования объекта в Guid
        /// </summary>
        /// <param name="Value">Значение</param>
        /// <returns>Guid</returns>
        public static Guid ToGuid(object Value)
        {
            return ToGuid(Value, Guid.Empty);
        }

        /// <summary>
        /// Метод реализующий конвертирования объекта в DateTime, если это возможно, в противном случае возвращается Дата по умолчанию
        /// </summary>
        /// <param name="Value">Значение</param>
        /// <param name="DefValue">Дата по умолчанию</param>
        /// <returns>System.DateTime</returns>
        public static DateTime ToDate(string Value, DateTime DefValue)
        {
            try
            {
                // Empty or whitespace text gives the default without parsing. The parse uses the
                // current culture.
                return IsEmptyString(Value) ? DefValue : DateTime.Parse(Value);
            }
            catch (Exception)
            {
                return DefValue;
            }
        }
        /// <summary>
        /// Метод реализующий конвертирования объекта в DateTime, если это возможно, в противном случае возвращается DateTime.MinValue
        /// </summary>
        /// <param name="Value">Значение</param>
        /// <returns>System.DateTime</returns>
        public static DateTime ToDate(string Value)
        {
            return ToDate(Value, DateTime.MinValue);
        }

        /// <summary>
        /// Метод, которий возвращает объект типа DBNull, если строкувое значение пуста, иначе - значение
        /// </summary>
        /// <param name="Value">Строкувое значение</param>
        /// <param name="EmptyIsDBNull">Пустая строкова - DBNull</param>
        /// <returns></returns>
        public static object ToDate(string Value, bool EmptyIsDBNull)
        {
            // Non-empty text is parsed with DateTime.MinValue as the fallback. Empty text gives
            // DBNull or DateTime.MinValue.
            if (!IsEmptyString(Value)) return ToDate(Value);
            return EmptyIsDBNull ? DBNull.Value : (object)ToDate("");
        }

        /// <summary>
        /// Метод реализующий конвертирования объекта в DateTime, если это возможно, в противном случае возвращается Дата по умолчанию
        /// </summary>
        /// <param name="Value">Значение</param>
        /// <param name="DefValue">Дата по умолчанию</param>
        /// <returns>System.DateTime</returns>
        public static DateTime ToDate(object Value, DateTime DefValue)
        {
            try
            {
                // This is an unbox, not a parse: a string value throws inside the try and gives
                // the default.
                return Convert.IsDBNull(Value) || (Value == null) ? DefValue : (DateTime)Value;
            }
            catch
            {
                return DefValue;
            }
        }
        /// <summary>
        /// Метод реализующий конвертирования объекта в DateTime, если это возможно, в противном случае возвращается DateTime.MinValue
        /// </summary>
        /// <param name="Value">Значение</param>
        /// <returns>System.DateTime</returns>
        public static DateTime ToDate(object Value)
        {
            return ToDate(Value, DateTime.MinValue);
        }
        /// <summary>
        /// Метод реализующий конвертирования объекта в строку даты
        /// </summary>
        /// <param name="Value">Значение</param>
        /// <param name="Format">Формат</param>
        /// <returns>Строка</returns>
        public static string ToDateString(object Value, string Format)
        {
            // DateTime.MinValue marks a missing or unconvertible value, so a real MinValue date
            // also gives "".
            DateTime dt = ToDate(Value);
            return dt != DateTime.MinValue ? dt.ToString(Format) : "";
        }

        /// <summary>
        /// Метод реализующий конвертирования строки в DateTime без учета локализации
        /// </summary>
        /// <param name="Value">Значение</param>
        /// <returns>DateTime</returns>
        public static DateTime ToDateIndependet(string Value)
        {
            try
            {
                // Uses the invariant culture, so the format does not depend on the server locale.
                // Null or unparsable text gives DateTime.MinValue.
                return Convert.IsDBNull(Value) || (Value == null) ? DateTime.MinValue : DateTime.Parse(Value, System.Globalization.DateTimeFormatInfo.InvariantInfo);
            }
            catch
            {
                return DateTime.MinValue;
            }
        }

        /// <summary>
        /// Метод реализующий конвертирования строки даты без учета локализации
        /// </summary>
        /// <param name="Value">Значение</param>
        /// <returns>Строка</returns>
        public static string ToDateStringIndependet(DateTime Value)
        {
            // The argument is boxed and goes through the object ToDate overload. MinValue gives
            // "".
            DateTime dt = ToDate(Value);
            return dt != DateTime.MinValue ? dt.ToString(System.Globalization.DateTimeFormatInfo.InvariantInfo) : "";
        }

		/// <summary>
		/// Метод преобразует UNICODE строку в массив байт UTF-8 кодировки
		/// </summary>
		/// <param name="str">Строка Unicode</param>
		/// <returns>Массив байт</returns>
		public static byte[] ToUTF8Bytes(string str)
		{
			// Goes from UTF-16 to UTF-8 in two steps and gives the same bytes as
			// Encoding.UTF8.GetBytes(str).
			return Encoding.Convert(Encoding.Unicode, Encoding.UTF8, Encoding.Unicode.GetBytes(str));
		}
 
        /// <summary>
        /// Метод реализующий конвертирования массива байтов в hex строку
        /// </summary>
        public static string BytesToHexStr( byte[] data )
        {
            int i, count, j;
            // The capacity is set to twice the byte count because every byte becomes two
            // characters.
            StringBuilder sb = new StringBuilder( (count = data.Length ) << 1 );

            for( i = 0 ; i < count ; i++ )
            {
                j = data[i];
                
                // Writes the high nibble first, so the text reads in byte order.
                sb.Append( HEX_TAB[(j >> 4) & 0x0f] );
                sb.Append( HEX_TAB[ j & 0x0f] );
            }
            
            return sb.ToString();
        }
        
        /// <summary>
        /// Метод реализующий конвертирования hex строки в байты
        /// </summary>
        public static byte[] HexStrToBytes( string hex )
        {
            int  i, count, j, count1, q;
            // An odd length cannot form whole bytes.
            if( (count1 = hex.Length ) % 2 == 1 )
            {
                return null;
            }
            
            // Each pair of characters forms one byte. Example: "0aFF" gives {0x0A, 0xFF}.
            count = count1 >> 1;
            int c;
            char ch;
            byte[] b = new byte[ count ];
            c = 0;
            
            for( i = 0, j = 0 ; i < count ; i++ )
            {
                c = 0;
                
                for( q = 0 ; q < 2 ; q++ )
                {
                    ch = hex[j++];
                    // Shifts the earlier nibble up before adding the next one, so the first
                    // character of each pair becomes the high nibble.
                    c <<= 4;
                    
                    if('0' <=ch && ch <= '9')
                    {
                        c |= ch - '0';
                    }
                    else if('a' <= ch && ch <= 'f')
                    {
                        c |= ch - 'a' + 10;
                    }                                
                    else if('A' <= ch && ch <= 'F')
                    {
                        c |= ch - 'A' + 10;
                    }                                
                    else
                    {
                        // One bad character rejects the whole string. No partial result is
                        // returned.
                        return null;
                    }
                }

                b[i] = (byte) c;
            }
                        
            return b;
        }
        #endregion
    }
}
