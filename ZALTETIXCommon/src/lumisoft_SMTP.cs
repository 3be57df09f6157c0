/*
 * Checks an SMTP server through the LumiSoft SMTP_Client by connecting, authenticating when a
 * login and password are given, sending NOOP and disconnecting. The whole session is timed as
 * ReplyTime. Any exception from the client gives ALERT_ERROR with its message.
 */
using System;
using LumiSoft.Net;
using LumiSoft.Net.SMTP.Client;


namespace ZALTETIX.Common
{
    public sealed class lumisoft_SMTP
    {
        public static MonitorResponse Check(string URL, int Port, string Login, string Password)
        {
            int StartTime = 0;
            int EndTime = 0;
            MonitorResponse rs = new MonitorResponse();
            SMTP_Client client = new SMTP_Client();

            try
            {
                StartTime = Environment.TickCount;

                client.Connect(URL, Port,false);
                
                // If UserName and Password is not empty authenticate
                if (Login != string.Empty && Password != string.Empty)
                {
                    client.Authenticate(Login,Password);
                }

                client.Noop();

                client.Disconnect();
                EndTime = Environment.TickCount;
                // ReplyTime here covers connect, authentication, NOOP and disconnect together, not
                // only the greeting.
                rs.ReplyTime = EndTime - StartTime;
                rs.StatusCode = StatusCode.OK;
                // On success the server's reply text is replaced by a fixed "+OK".
                rs.StatusDescription = "+OK";
            }
            catch (Exception ex)
            {
                rs.StatusCode = StatusCode.ALERT_ERROR;
                rs.StatusDescription = ex.Message;
            }
            finally
            {
                // The client is still connected at this point only when an exception came before
                // Disconnect, so this closes the session on failure.
                if (client.IsConnected)
                    client.Disconnect();
                client = null;
            }
            return rs;
        }
    }
}
