/*
 * Times a plain TCP connect to the given host and port. A successful connect gives OK together
 * with the connect time in milliseconds. Any exception gives ALERT_ERROR with the exception's
 * message, and the finally block always closes the client.
 */
using System;
using System.Net.Sockets;

namespace ZALTETIX.Common
{
    public sealed class customMonitor
    {
        public static MonitorResponse Check(string URL, int Port)
        {
            int StartTime = 0;
            int EndTime = 0;
            MonitorResponse rs = new MonitorResponse();
            TcpClient client = null;
            try
            {
                StartTime = Environment.TickCount;
                client = new TcpClient();
                client.Connect(URL, Port);
                EndTime = Environment.TickCount;
                // TickCount is in milliseconds. For example, a start of 1000 and an end of 1042
                // give a ReplyTime of 42.
                rs.ReplyTime = EndTime - StartTime;
                rs.StatusCode = StatusCode.OK;
                rs.StatusDescription = "OK";
            }
            catch (Exception ex)
            {
                rs.StatusCode = StatusCode.ALERT_ERROR;
                rs.StatusDescription = ex.Message;
            }
            finally
            {
                if (client != null)
                    client.Close();
                client = null;
            }
            return rs;
        }
    }
}
