/*
 * Runs loopback servers for tests. ScriptServer accepts TCP clients on a port the OS picks, gives
 * each client its own thread, sends it a greeting line and passes every received line to the
 * script until the script returns false or the client closes. WebServer starts an HttpListener on
 * a port found by ClosedPort and hands each request to a handler, then closes the response. Both
 * accept loops run through Background, which swallows exceptions, so stopping a listener in
 * Dispose ends its loop by making the blocking accept throw.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace ZALTETIXCommonTests
{
    // A loopback TCP server that sends a greeting and answers each received line through a script;
    // the script writes its replies with send and returns false to close the connection.
    sealed class ScriptServer : IDisposable
    {
        /// <summary>
        /// Port 0 lets the OS choose a free port, and Port reads the port actually bound after
        /// Start.
        /// </summary>
        readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
        public int Port { get { return ((IPEndPoint)listener.LocalEndpoint).Port; } }

        public ScriptServer(string greeting, Func<string, Action<string>, bool> script)
        {
            listener.Start();
            Background(() =>
            {
                while (true)
                {
                    TcpClient c = listener.AcceptTcpClient();
                    Background(() => Serve(c, greeting, script));
                }
            });
        }

        static void Serve(TcpClient c, string greeting, Func<string, Action<string>, bool> script)
        {
            using (c)
            {
                NetworkStream s = c.GetStream();
                // Each reply gets "\r\n" appended and is written as ASCII; ReadLine below strips
                // the line ending from incoming lines.
                Action<string> send = text => { byte[] b = Encoding.ASCII.GetBytes(text + "\r\n"); s.Write(b, 0, b.Length); };
                send(greeting);
                var reader = new StreamReader(s, Encoding.ASCII);
                string line;
                // The loop stops when the client closes (ReadLine returns null) or the script
                // returns false, and the using block then disposes the client.
                while ((line = reader.ReadLine()) != null && script(line, send)) { }
            }
        }

        public static void Background(Action a)
        {
            // Exceptions are swallowed, so a failing script or a stopped listener ends the thread
            // quietly, and IsBackground keeps these threads from holding the process open.
            new Thread(() => { try { a(); } catch (Exception) { } }) { IsBackground = true }.Start();
        }

        /// <summary>
        /// Binds port 0, reads the assigned port and stops, so the port is free but not reserved
        /// and another process may take it before it is used.
        /// </summary>
        public static int ClosedPort()
        {
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        public void Dispose() { listener.Stop(); }
    }

    sealed class WebServer : IDisposable
    {
        readonly HttpListener listener = new HttpListener();
        /// <summary>
        /// HttpListener prefixes need an explicit port, so a free one is found first.
        /// </summary>
        public readonly string Url = "http://127.0.0.1:" + ScriptServer.ClosedPort() + "/";

        public WebServer(Action<HttpListenerContext> handle)
        {
            listener.Prefixes.Add(Url);
            listener.Start();
            ScriptServer.Background(() =>
            {
                while (true)
                {
                    var ctx = listener.GetContext();
                    // If handle throws, Background swallows the exception and the loop ends, so
                    // the server stops answering.
                    handle(ctx);
                    ctx.Response.Close();
                }
            });
        }

        /// <summary>
        /// The status, type and length are set before the body is written, because the headers go
        /// out with the first body bytes.
        /// </summary>
        public static void Reply(HttpListenerContext ctx, int status, string body)
        {
            byte[] b = Encoding.ASCII.GetBytes(body);
            ctx.Response.StatusCode = status;
            ctx.Response.ContentType = "text/plain";
            ctx.Response.ContentLength64 = b.Length;
            ctx.Response.OutputStream.Write(b, 0, b.Length);
        }

        public void Dispose() { listener.Close(); }
    }
}
