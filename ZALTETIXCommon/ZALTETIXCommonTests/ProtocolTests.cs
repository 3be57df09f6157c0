/*
 * Tests the protocol checkers. Each Check returns a MonitorResponse whose StatusCode is OK or
 * ALERT_ERROR, along with timing, size, hash and description. Servers run locally: WebServer for
 * HTTP, ScriptServer with a per-line handler for the text protocols, and a UdpClient on loopback
 * port 53 for DNS. ClosedPort supplies a port that refuses connections. In every case shown, a
 * failure comes back as ALERT_ERROR rather than as an exception.
 */
using System;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Xunit;
using ZALTETIX.Common;

namespace ZALTETIXCommonTests
{
    public class HttpMonitorTests
    {
        [Fact]
        public void ContentIsMeasuredAndHashed()
        {
            string body = "hello";
            using (var web = new WebServer(ctx => WebServer.Reply(ctx, 200, body)))
            {
                // When the last argument is true the body is read: ContentSize is its byte count,
                // HashCode its MD5 in lowercase hex and Content its bytes.
                MonitorResponse rs = httpMonitor.Check(web.Url, "", "", true);
                Assert.Equal(StatusCode.OK, rs.StatusCode);
                Assert.Equal(5, rs.ContentSize);
                Assert.Equal("5d41402abc4b2a76b9719d911017c592", rs.HashCode);
                Assert.Equal(Encoding.ASCII.GetBytes("hello"), rs.Content);
                Assert.StartsWith("text/plain", rs.ContentType);
                Assert.True(rs.ReplyTime > 0 && rs.LoadTime > 0);

                // An empty body still succeeds, with size 0 and the MD5 of no bytes.
                body = "";
                rs = httpMonitor.Check(web.Url, "", "", true);
                Assert.Equal(StatusCode.OK, rs.StatusCode);
                Assert.Equal(0, rs.ContentSize);
                Assert.Equal("d41d8cd98f00b204e9800998ecf8427e", rs.HashCode);

                // Without reading the body, HashCode is "" and LoadTime is 0, so LoadTime covers
                // the body download.
                rs = httpMonitor.Check(web.Url, "", "", false);
                Assert.Equal(StatusCode.OK, rs.StatusCode);
                Assert.Equal("", rs.HashCode);
                Assert.Equal(0, rs.LoadTime);
            }
        }

        [Fact]
        public void NotFoundRefusedAndUnauthorisedAreAlerts()
        {
            using (var web = new WebServer(ctx =>
            {
                if (ctx.Request.Url.AbsolutePath == "/missing") { WebServer.Reply(ctx, 404, "no"); return; }
                string auth = ctx.Request.Headers["Authorization"];
                // Only the exact Basic credentials for bob:pw pass. Anything else gets 401 with a
                // Basic challenge.
                if (auth == "Basic " + Convert.ToBase64String(Encoding.ASCII.GetBytes("bob:pw")))
                    WebServer.Reply(ctx, 200, "in");
                else
                {
                    ctx.Response.AddHeader("WWW-Authenticate", "Basic realm=\"t\"");
                    WebServer.Reply(ctx, 401, "out");
                }
            }))
            {
                // Both 404 and 401 count as ALERT_ERROR.
                Assert.Equal(StatusCode.ALERT_ERROR, httpMonitor.Check(web.Url + "missing", "", "", false).StatusCode);
                Assert.Equal(StatusCode.ALERT_ERROR, httpMonitor.Check(web.Url, "", "", false).StatusCode);
                // Credentials given to Check are accepted by the Basic check above.
                Assert.Equal(StatusCode.OK, httpMonitor.Check(web.Url, "bob", "pw", false).StatusCode);
            }
            MonitorResponse refused = httpMonitor.Check("http://127.0.0.1:" + ScriptServer.ClosedPort() + "/", "", "", false);
            Assert.Equal(StatusCode.ALERT_ERROR, refused.StatusCode);
            Assert.NotEqual("", refused.StatusDescription);
            // A URL without a scheme also fails, and the error text goes into the description.
            MonitorResponse malformed = httpMonitor.Check("127.0.0.1", "", "", false);
            Assert.Equal(StatusCode.ALERT_ERROR, malformed.StatusCode);
            Assert.NotEqual("", malformed.StatusDescription);
        }
    }

    public class MailAndFtpMonitorTests
    {
        /// <summary>
        /// Each switch case answers one FTP command. PASV opens a data listener on a free port and
        /// announces the port as high and low bytes; for example, 50000 is sent as 195,80 because
        /// 195*256 + 80 = 50000.
        /// </summary>
        static ScriptServer Ftp(string listing)
        {
            TcpListener data = null;
            return new ScriptServer("220 ready", (line, send) =>
            {
                switch (line.Split(' ')[0].ToUpperInvariant())
                {
                    case "USER": send("331 password please"); break;
                    // Only "secret" logs in; any other password gets 530.
                    case "PASS": send(line == "PASS secret" ? "230 logged in" : "530 login incorrect"); break;
                    case "PWD": send("257 \"/\" is current"); break;
                    case "PASV":
                        data = new TcpListener(IPAddress.Loopback, 0);
                        data.Start();
                        int p = ((IPEndPoint)data.LocalEndpoint).Port;
                        send("227 Entering Passive Mode (127,0,0,1," + p / 256 + "," + p % 256 + ")");
                        break;
                    case "NLST":
                        // NLST sends the listing over the data connection accepted from the PASV
                        // listener and then stops that listener, so each listing needs a fresh
                        // PASV.
                        send("150 Opening data connection");
                        using (TcpClient dc = data.AcceptTcpClient())
                            dc.GetStream().Write(Encoding.ASCII.GetBytes(listing), 0, listing.Length);
                        data.Stop();
                        send("226 Transfer complete");
                        break;
                    // Returning false after the reply ends the session on QUIT.
                    case "QUIT": send("221 bye"); return false;
                    default: send("200 OK"); break;
                }
                return true;
            });
        }

        [Fact]
        public void FtpListsPassivelyAndRefusesBadLogin()
        {
            string listing = "a.txt\r\nb.txt\r\n";
            using (var ftp = Ftp(listing))
            {
                string url = "ftp://127.0.0.1:" + ftp.Port + "/";
                MonitorResponse rs = ftpMonitor.Check(url, true, true, "joe", "secret");
                Assert.Equal(StatusCode.OK, rs.StatusCode);
                // The listing is sized and hashed like an HTTP body: its length, and the MD5 of
                // its ASCII bytes.
                Assert.Equal(listing.Length, rs.ContentSize);
                Assert.Equal(BRAREREL.Tools.Security.md5HashCode(Encoding.ASCII.GetBytes(listing)), rs.HashCode);
                Assert.True(rs.ReplyTime > 0 && rs.LoadTime > 0);

                // The 530 reply to the wrong password makes the check fail.
                Assert.Equal(StatusCode.ALERT_ERROR, ftpMonitor.Check(url, true, false, "joe", "wrong").StatusCode);
            }
            Assert.Equal(StatusCode.ALERT_ERROR,
                ftpMonitor.Check("ftp://127.0.0.1:" + ScriptServer.ClosedPort() + "/", true, false, "joe", "secret").StatusCode);
        }

        [Fact]
        public void Pop3LogsInAndReportsRefusals()
        {
            using (var pop = new ScriptServer("+OK POP3 ready", (line, send) =>
            {
                // The handler returns false for any line it does not know.
                if (line.StartsWith("USER ")) send("+OK");
                else if (line.StartsWith("PASS ")) send(line == "PASS secret" ? "+OK mailbox locked" : "-ERR invalid password");
                else if (line == "STAT") send("+OK 2 320");
                else return false;
                return true;
            }))
            {
                MonitorResponse rs = pop3Monitor.Check("127.0.0.1", pop.Port, "joe", "secret");
                Assert.Equal(StatusCode.OK, rs.StatusCode);
                // On success the description is "+OK", not the server's full line.
                Assert.Equal("+OK", rs.StatusDescription);
                Assert.True(rs.ReplyTime > 0 && rs.LoadTime > 0);
                // Empty credentials still give OK against this script.
                Assert.Equal(StatusCode.OK, pop3Monitor.Check("127.0.0.1", pop.Port, "", "").StatusCode);

                rs = pop3Monitor.Check("127.0.0.1", pop.Port, "joe", "wrong");
                Assert.Equal(StatusCode.ALERT_ERROR, rs.StatusCode);
                // A refused login puts the server's -ERR line at the start of the description.
                Assert.StartsWith("-ERR invalid password", rs.StatusDescription);
            }
            Assert.Equal(StatusCode.ALERT_ERROR, pop3Monitor.Check("127.0.0.1", ScriptServer.ClosedPort(), "", "").StatusCode);
        }

        [Fact]
        public void SmtpNoopMustAnswer250()
        {
            // The handler captures this variable, so changing it between checks changes the NOOP
            // reply.
            string noop = "250 OK";
            using (var smtp = new ScriptServer("220 localhost ESMTP", (line, send) =>
            {
                if (line != "NOOP") return false;
                send(noop);
                return true;
            }))
            {
                MonitorResponse rs = smtpMonitor.Check("127.0.0.1", smtp.Port);
                // Only a 250 reply to NOOP is OK; the 502 reply fails and is kept in the
                // description.
                Assert.Equal(StatusCode.OK, rs.StatusCode);
                Assert.Equal("+OK", rs.StatusDescription);
                noop = "502 not implemented";
                rs = smtpMonitor.Check("127.0.0.1", smtp.Port);
                Assert.Equal(StatusCode.ALERT_ERROR, rs.StatusCode);
                Assert.StartsWith("502", rs.StatusDescription);
            }
            Assert.Equal(StatusCode.ALERT_ERROR, smtpMonitor.Check("127.0.0.1", ScriptServer.ClosedPort()).StatusCode);
        }

        [Fact]
        public void LumisoftSmtpWithAndWithoutLogin()
        {
            bool offerAuth = false;
            string seenAuth = null;
            bool plainPending = false;
            // AUTH PLAIN is offered in the EHLO reply only when offerAuth is set. Both the
            // one-line form and the two-step form are handled: in the two-step form "AUTH PLAIN"
            // gets 334 and the next line carries the credentials. The base64 after the last space
            // is decoded into seenAuth.
            Func<string, Action<string>, bool> script = (line, send) =>
            {
                string cmd = line.Split(' ')[0].ToUpperInvariant();
                if (plainPending || cmd == "AUTH")
                {
                    if (line == "AUTH PLAIN") { plainPending = true; send("334 "); return true; }
                    plainPending = false;
                    seenAuth = Encoding.ASCII.GetString(Convert.FromBase64String(line.Substring(line.LastIndexOf(' ') + 1)));
                    // The PLAIN payload is an empty authorization id, then the user and the
                    // password, each preceded by a NUL.
                    send(seenAuth == "\0joe\0secret" ? "235 2.7.0 Authentication successful" : "535 5.7.8 Authentication failed");
                }
                else if (cmd == "EHLO") send(offerAuth ? "250-localhost\r\n250-AUTH PLAIN\r\n250 8BITMIME" : "250-localhost\r\n250 8BITMIME");
                else if (cmd == "QUIT") { send("221 bye"); return false; }
                else send("250 OK");
                return true;
            };
            using (var smtp = new ScriptServer("220 localhost ESMTP", script))
            {
                MonitorResponse rs = lumisoft_SMTP.Check("127.0.0.1", smtp.Port, "", "");
                Assert.Equal(StatusCode.OK, rs.StatusCode);
                // With no credentials and no AUTH offered, no authentication is attempted.
                Assert.Null(seenAuth);

                offerAuth = true;
                Assert.Equal(StatusCode.OK, lumisoft_SMTP.Check("127.0.0.1", smtp.Port, "joe", "secret").StatusCode);
                Assert.Equal("\0joe\0secret", seenAuth);
                // A 535 reply to wrong credentials makes the check fail.
                Assert.Equal(StatusCode.ALERT_ERROR, lumisoft_SMTP.Check("127.0.0.1", smtp.Port, "joe", "wrong").StatusCode);
            }
            Assert.Equal(StatusCode.ALERT_ERROR, lumisoft_SMTP.Check("127.0.0.1", ScriptServer.ClosedPort(), "", "").StatusCode);
        }
    }

    public class SocketMonitorTests
    {
        [Fact]
        public void CustomPortOpenAndClosed()
        {
            using (var open = new ScriptServer("hi", (line, send) => false))
                Assert.Equal(StatusCode.OK, customMonitor.Check("127.0.0.1", open.Port).StatusCode);
            Assert.Equal(StatusCode.ALERT_ERROR, customMonitor.Check("127.0.0.1", ScriptServer.ClosedPort()).StatusCode);
        }

        [Fact]
        public void PingLoopback()
        {
            MonitorResponse rs = pingMonitor.Check("127.0.0.1");
            Assert.Equal(StatusCode.OK, rs.StatusCode);
            Assert.Equal("Success", rs.StatusDescription);
        }

        [Fact]
        public void DnsQueryGoesToTheResolvedServer()
        {
            string asked = null;
            // The checker's query is expected to arrive at this socket on loopback port 53.
            using (var udp = new UdpClient(new IPEndPoint(IPAddress.Loopback, 53)))
            {
                ScriptServer.Background(() =>
                {
                    while (true)
                    {
                        IPEndPoint from = null;
                        byte[] q = udp.Receive(ref from);
                        // The name begins right after the 12-byte header as length-prefixed labels
                        // ending in a zero byte, and the labels are joined with dots.
                        int end = 12;
                        var name = new StringBuilder();
                        for (int len; (len = q[end]) != 0; end += len + 1)
                            name.Append(name.Length > 0 ? "." : "").Append(Encoding.ASCII.GetString(q, end + 1, len));
                        asked = name.ToString();
                        // Steps past the zero byte and the four bytes after the name, so the first
                        // end bytes of the query form the question copied into the reply.
                        end += 5;
                        // The reply is the copied question plus a 16-byte answer record.
                        byte[] r = new byte[end + 16];
                        Array.Copy(q, r, end);
                        r[2] = 0x81; r[3] = 0x80; r[7] = 1; r[9] = 0; r[11] = 0;
                        byte[] answer = { 0xC0, 0x0C, 0, 1, 0, 1, 0, 0, 0, 60, 0, 4, 127, 0, 0, 1 };
                        Array.Copy(answer, 0, r, end, answer.Length);
                        udp.Send(r, r.Length, from);
                    }
                });
                MonitorResponse rs = lumisoft_DNS.Check("localhost");
                Assert.Equal(StatusCode.OK, rs.StatusCode);
                Assert.Equal("localhost", asked);
            }
            // Once the socket is disposed nothing answers, and the check fails with a fixed "not
            // responding" description.
            MonitorResponse silent = lumisoft_DNS.Check("localhost");
            Assert.Equal(StatusCode.ALERT_ERROR, silent.StatusCode);
            Assert.Equal("DNS server not responding.", silent.StatusDescription);
        }
    }
}
