/*
 * Checks an SMTP server over a raw socket. It times the connect and greeting as ReplyTime, then
 * sends NOOP and requires a reply starting with "250", timing that exchange as LoadTime. It then
 * sends QUIT and disconnects. Each failure becomes ALERT_ERROR with the server's text or the
 * exception message.
 */
using System;
using System.Text;

namespace ZALTETIX.Common
{
    public sealed class smtpMonitor
    {
        private const int PORT = 25;

        public static MonitorResponse Check(string URL, int Port)
        {
            int StartTime = 0;
            int EndTime = 0;
            MonitorResponse rs = new MonitorResponse();
            ZALTETIXTcpClient client = new ZALTETIXTcpClient();

            try
            {
                StartTime = Environment.TickCount;
                client.Connect(URL, Port);
                
                // The greeting is read but not checked. Only the NOOP reply decides the outcome.
                byte [] inbuffer= client.Receive();
                EndTime = Environment.TickCount;
                rs.ReplyTime = EndTime - StartTime;
                rs.StatusDescription = Encoding.ASCII.GetString(inbuffer);

                StartTime = Environment.TickCount;
                client.Send(Encoding.ASCII.GetBytes("NOOP" + "\r\n"));
                inbuffer = client.Receive();
                rs.StatusDescription = Encoding.ASCII.GetString(inbuffer);
                // For example, "250 OK" passes, while "500 unknown command" throws with the
                // server's text. A reply shorter than three characters also throws, through
                // Substring.
                if (rs.StatusDescription.Substring(0,3).CompareTo("250")!=0)
                {
                    throw new Exception(rs.StatusDescription);
                }
                EndTime = Environment.TickCount;
                // Unlike in the HTTP and POP3 checks, this LoadTime is not raised from 0 to 1.
                rs.LoadTime = EndTime - StartTime;

                client.Send(Encoding.ASCII.GetBytes("QUIT" + "\r\n"));
                client.Disconnect();
                rs.StatusCode = StatusCode.OK;
                // The server's reply is replaced by a fixed "+OK" on success.
                rs.StatusDescription = "+OK";
            }
            catch (Exception ex)
            {
                rs.StatusCode = StatusCode.ALERT_ERROR;
                rs.StatusDescription = ex.Message;
            }
            finally
            {
                client.Disconnect();
            }
            return rs;


        }
    }
}
