/*
 * Sends one ICMP echo with a 32-byte ASCII payload, DontFragment set and a 3-second timeout. Only
 * a Success reply sets OK and the round-trip time. Any exception gives ALERT_ERROR.
 */
using System;
using System.Net.NetworkInformation;
using System.Text;

namespace ZALTETIX.Common
{
    public sealed class pingMonitor
    {
        /// <summary>
        /// This timeout is in milliseconds.
        /// </summary>
        private const int TIMEOUT = 3000;

        public static MonitorResponse Check(string URL)
        {
            MonitorResponse rs = new MonitorResponse();
            Ping ping = new Ping();
            PingOptions pingOptions = new PingOptions();

            try
            {
                pingOptions.DontFragment = true;

                string data = "aaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaa";
                byte[] buffer = Encoding.ASCII.GetBytes(data);

                PingReply pingReply = ping.Send(URL, TIMEOUT, buffer, pingOptions);

                if (pingReply.Status == IPStatus.Success)
                {
                    rs.ReplyTime = (int)pingReply.RoundtripTime;
                    rs.StatusCode = StatusCode.OK;
                }

                // When the status is not Success, StatusCode keeps whatever default
                // MonitorResponse gives it, and the description holds the status name, for example
                // "TimedOut".
                rs.StatusDescription = pingReply.Status.ToString();

            }
            catch (Exception ex)
            {
                rs.StatusCode = StatusCode.ALERT_ERROR;
                // Ping reports its failures as a PingException that wraps the real cause, so the
                // inner message is preferred when there is one.
                if (ex.InnerException != null)
                    rs.StatusDescription = ex.InnerException.Message;
                else
                    rs.StatusDescription = ex.Message;
            }
            finally
            {
                ping = null;
            }
            return rs;
        }
   }
    
}
