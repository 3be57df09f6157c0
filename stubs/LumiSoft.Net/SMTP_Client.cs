// Stand-in for LumiSoft.Net.SMTP.Client.SMTP_Client: hands on to MailKit's SmtpClient.
using MailKit.Security;

namespace LumiSoft.Net.SMTP.Client
{
    public class SMTP_Client
    {
        private readonly MailKit.Net.Smtp.SmtpClient client = new MailKit.Net.Smtp.SmtpClient();

        public void Connect(string host, int port, bool ssl)
        {
            client.Connect(host, port, ssl ? SecureSocketOptions.SslOnConnect : SecureSocketOptions.None);
        }

        public void Authenticate(string userName, string password) { client.Authenticate(userName, password); }
        public void Noop() { client.NoOp(); }
        public void Disconnect() { client.Disconnect(true); }
        public bool IsConnected { get { return client.IsConnected; } }
    }
}
