/*
 * Keeps one ZALTETIXTcpClient open to a monitor and exchanges short ASCII commands with it.
 * Connect opens the socket and reads the greeting. SendData sends a command and reads one reply.
 * Disconnect sends BYE and then closes the socket.
 */
namespace ZALTETIX.Common
{
    public class MonitorCommander
    {
        ZALTETIXTcpClient mainClient = new ZALTETIXTcpClient();

        public bool Connect(string MonitorIP, int MonitorPort)
        {
            bool result = false;

            mainClient.Connect(MonitorIP, MonitorPort);

            if (mainClient.Connected)
            {
                // The greeting is read and discarded, so that SendData's first read gets the reply
                // to its own command.
                mainClient.ReceiveString();
                result = true;
            }

            return result;
        }

        public void Disconnect()
        {
            if (mainClient.Connected)
            {
                mainClient.SendString("BYE");
                mainClient.Disconnect();
            }
        }
        public bool Connected
        {
            get
            {
                return mainClient.Connected;
            }
        }
        public bool SendData(string data)
        {
            try
            {
                if (!Connected)
                {
                    return false;
                }
                string response = "";
                mainClient.SendString(data);
                response = mainClient.ReceiveString();

                // A reply counts as accepted when its first character is '+'. An empty reply makes
                // Substring throw, and the catch turns that into false.
                return response.Substring(0, 1) == "+";
            }
            catch
            {
                return false;
            }
        }
    }
}
