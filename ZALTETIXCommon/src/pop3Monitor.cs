/*
 * Checks a POP3 server by connecting and timing the greeting as ReplyTime. When both credentials
 * are given, it sends USER, PASS and STAT, each of which must answer "+OK", and times that
 * exchange as LoadTime. It then sends QUIT and disconnects. Each failed step throws, and the catch
 * reports ALERT_ERROR with the server's text or the exception message.
 */
using System;
using System.Text;

namespace ZALTETIX.Common
{
    public sealed class pop3Monitor
    {
        private const int PORT = 110;

        public static MonitorResponse Check(string URL, int Port, string UserName, string Password)
        {
            int StartTime = 0;
            int EndTime = 0;
            MonitorResponse rs = new MonitorResponse();
            ZALTETIXTcpClient client = new ZALTETIXTcpClient();

            try
            {
                StartTime = Environment.TickCount;
                // A failed connect does not throw here. It surfaces when Receive reads from the
                // missing stream, and that exception lands in the catch.
                client.Connect(URL, Port);
                

                byte[] inbuffer = client.Receive();

                EndTime = Environment.TickCount;
                rs.ReplyTime = EndTime - StartTime;
                
                // The greeting is kept as the description only until the success path overwrites
                // it.
                rs.StatusDescription = Encoding.ASCII.GetString(inbuffer);

                // If UserName and Password is not empty authenticate
                if (UserName != string.Empty && Password != string.Empty)
                {
                    StartTime = Environment.TickCount;
                    client.Send(Encoding.ASCII.GetBytes("USER " + UserName + "\r\n"));
                    inbuffer = client.Receive();

                    rs.StatusDescription = Encoding.ASCII.GetString(inbuffer);
                    // Only the first three characters are compared. For example, "-ERR bad user"
                    // gives "-ER", which differs from "+OK", so the server's text is thrown. A
                    // reply shorter than three characters makes Substring throw, which also ends
                    // in ALERT_ERROR.
                    if (rs.StatusDescription.Substring(0, 3).CompareTo("+OK") != 0)
                    {
                        throw new Exception(rs.StatusDescription);
                    }

                    client.Send(Encoding.ASCII.GetBytes("PASS " + Password + "\r\n"));
                    inbuffer = client.Receive();

                    rs.StatusDescription = Encoding.ASCII.GetString(inbuffer);
                    if (rs.StatusDescription.Substring(0, 3).CompareTo("+OK") != 0)
                    {
                        throw new Exception(rs.StatusDescription);
                    }

                        
                    client.Send(Encoding.ASCII.GetBytes("STAT\r\n"));
                    inbuffer = client.Receive();
                    
                    rs.StatusDescription = Encoding.ASCII.GetString(inbuffer);
                    if (rs.StatusDescription.Substring(0, 3).CompareTo("+OK") != 0)
                    {
                        throw new Exception(rs.StatusDescription);
                    }

                    EndTime = Environment.TickCount;
                    // LoadTime runs from sending USER through the STAT reply.
                    rs.LoadTime = EndTime - StartTime;
                    
                    // The bump from 0 to 1 happens only in the authenticated path, so an
                    // unauthenticated check can still report a ReplyTime of 0.
                    if (rs.ReplyTime == 0) rs.ReplyTime = 1;
                    if (rs.LoadTime == 0) rs.LoadTime = 1;
                }

                client.Send(Encoding.ASCII.GetBytes("QUIT\r\n"));
                client.Disconnect();

                rs.StatusCode = StatusCode.OK;
                rs.StatusDescription = "+OK";
            }
            catch (Exception ex)
            {
                rs.StatusCode = StatusCode.ALERT_ERROR;
                rs.StatusDescription = ex.Message;
            }
            finally
            {
                // Disconnect may run twice. The second call finds both fields already null and
                // changes nothing.
                client.Disconnect();
            }
            return rs;
        }
    }
}
