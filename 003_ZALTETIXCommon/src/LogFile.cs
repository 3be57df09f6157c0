using System;

namespace ZALTETIX.Common
{
    /// <summary>
    /// Write is empty, so nothing passed to it is recorded anywhere.
    /// </summary>
    public sealed class LogFile
    {
        public static void Write(string message)
        {
        }

        public static string FileName()
        {
            // Year plus zero-padded month, e.g. March 2024 gives "202403.log", so one file name
            // per month.
            return DateTime.Now.Year.ToString() + DateTime.Now.Month.ToString("00") + ".log";
        }
    }
}
