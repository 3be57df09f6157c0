using System;

namespace ZALTETIX.Common
{
    /// <summary>
    /// Write appends each message as one line to the file FileName() names, in the current
    /// directory.
    /// </summary>
    public sealed class LogFile
    {
        private static readonly object sync = new object();

        public static void Write(string message)
        {
            // Work-queue threads log at once, so the appends are serialised.
            lock (sync)
                System.IO.File.AppendAllText(FileName(), message + Environment.NewLine);
        }

        public static string FileName()
        {
            // Year plus zero-padded month, e.g. March 2024 gives "202403.log", so one file name
            // per month.
            return DateTime.Now.Year.ToString() + DateTime.Now.Month.ToString("00") + ".log";
        }
    }
}
