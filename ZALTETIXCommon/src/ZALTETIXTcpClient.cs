/*
 * Wraps TcpClient with a connection flag and raw or ASCII send and receive helpers. Connect
 * catches every failure and clears the flag instead of throwing, so callers must check Connected.
 * Send and Receive use networkStream directly, so after a failed connect they throw
 * NullReferenceException.
 */
using System;
using System.Net.Sockets;
using System.IO;

namespace ZALTETIX.Common
{
    public class ZALTETIXTcpClient
    {
        /// <summary>
        /// This is the size of the chunk for each read. A longer message is gathered across several
        /// reads into the MemoryStream.
        /// </summary>
        private const int BUFFER_SIZE = 4096;

        private TcpClient tcpClient;
        private NetworkStream networkStream;

        private bool m_Connected;

        public bool Connected
        {
            get { return m_Connected; }
        }

        public void Connect(string hostname, int port)
        {
            try
            {
                tcpClient = new TcpClient();
                tcpClient.Connect(hostname, port);

                networkStream = tcpClient.GetStream();
                m_Connected = (networkStream != null);
                
            }
            catch
            {
                // The failure is swallowed here, so callers find out only through Connected.
                m_Connected = false;
            }
        }

        public void Disconnect()
        {
            try
            {
                if (networkStream != null)
                {
                    networkStream.Close();
                    networkStream = null;
                }
                if (tcpClient != null)
                {
                    tcpClient.Close();
                    tcpClient = null;
                }
                // If a Close call throws, the empty catch leaves m_Connected at its old value.
                m_Connected = false;
            }
            catch (Exception)
            {
            }
        }

        public string ReceiveString()
        {
            // Bytes are decoded as ASCII, so any byte above 127 becomes '?'.
            return System.Text.Encoding.ASCII.GetString(Receive());
        }

        public byte[] Receive()
        {
            int bytesRead = 0;
            byte[] buffer = new byte[BUFFER_SIZE];
            MemoryStream myMemoryStream = new MemoryStream();
            do
            {
                // Read blocks until at least one byte arrives. The loop ends as soon as no more
                // bytes are already buffered, so a message is taken to end at the first gap in
                // arrival.
                bytesRead = networkStream.Read(buffer, 0, BUFFER_SIZE);
                if (bytesRead > 0)
                    myMemoryStream.Write(buffer, 0, bytesRead);
            }
            while (networkStream.DataAvailable);

            return myMemoryStream.ToArray();
        }

        public void SendString(string data)
        {
            Send(System.Text.Encoding.ASCII.GetBytes(data));
        }

        public void Send(byte[] data)
        {
            networkStream.Write(data, 0, data.Length);
        }
    }
}
