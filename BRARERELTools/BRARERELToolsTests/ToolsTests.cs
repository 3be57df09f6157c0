/*
 * Tests for the BRAREREL.Tools helpers: byte and hex conversion, parsing with default values,
 * Blowfish, MD5 and GZip round trips, and HTTPClient against a local HttpListener. WebServer binds
 * a loopback port chosen by FreePort and passes each request to the supplied handler on a
 * background thread. It closes each response after the handler returns. The HTTPClient handler
 * records the last Cookie header and body so the asserts can check what the client sent.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using BRAREREL.Tools;
using Xunit;

namespace BRARERELToolsTests
{
    public class ConvertersTests
    {
        [Fact]
        public void IntegersAreBigEndianBothWays()
        {
            // 0x01020304 gives bytes 1,2,3,4 with the most significant byte first, and FF 00 00 01
            // reads back as 0xFF000001, so both directions are big-endian.
            Assert.Equal(new byte[] { 1, 2, 3, 4 }, Converters.UIntToBytes(0x01020304));
            Assert.Equal(0xFF000001u, Converters.BytesToUInt(new byte[] { 0xFF, 0, 0, 1 }));
            byte[] buf = new byte[6];
            // The index is passed by ref, and each call advances it by the value's width (2 for
            // the ushort, 4 for the uint), so one six-byte buffer holds both values back to back.
            uint index = 0;
            Converters.UShortToBytes(0xABCD, buf, ref index);
            Converters.UIntToBytes(0xDEADBEEF, buf, ref index);
            index = 0;
            Assert.Equal((ushort)0xABCD, Converters.BytesToUShort(buf, ref index));
            Assert.Equal(0xDEADBEEFu, Converters.BytesToUInt(buf, ref index));
            // 2 + 4 bytes read leaves the index at 6.
            Assert.Equal(6u, index);
        }

        [Fact]
        public void HexStringsConvertAndBadOnesGiveNull()
        {
            // Hex input is accepted in either case, and output is lowercase with two digits per
            // byte, so leading zeros are kept.
            Assert.Equal(new byte[] { 0x0A, 0xFF }, Converters.HexStrToBytes("0aFF"));
            Assert.Equal("00a1ff", Converters.BytesToHexStr(new byte[] { 0, 0xA1, 0xFF }));
            // An odd digit count or a non-hex character gives null rather than a partial array.
            Assert.Null(Converters.HexStrToBytes("abc"));
            Assert.Null(Converters.HexStrToBytes("0g"));
        }

        [Fact]
        public void ValuesFallBackToDefaults()
        {
            Assert.Equal(42, Converters.ToInt("42"));
            // Text that fails to parse, and DBNull, both return the supplied default.
            Assert.Equal(7, Converters.ToInt("4x", 7));
            Assert.Equal(5, Converters.ToInt(DBNull.Value, 5));
            Assert.Equal("d", Converters.ToString(DBNull.Value, "d"));
            Assert.True(Converters.ToBool(null, true));
            // "01:30" is read as hours and minutes, which is 90 minutes.
            Assert.Equal(TimeSpan.FromMinutes(90), Converters.ToTimeSpan("01:30"));
            Assert.Equal(Guid.Empty, Converters.ToGuid("not a guid"));
            Assert.True(Converters.IsEmptyString((object)"  "));
        }

        [Fact]
        public void OutOfRangeNumbersGiveTheDefault()
        {
            // 3000000000 is above int.MaxValue (2147483647), so ToInt returns 7 while ToLong
            // accepts the value. 1e39 is above float's largest value (about 3.4e38), so ToFloat
            // returns 2.
            Assert.Equal(7, Converters.ToInt("3000000000", 7));
            Assert.Equal(3000000000L, Converters.ToLong("3000000000"));
            Assert.Equal(2f, Converters.ToFloat("1e39", 2f));
        }

        [Fact]
        public void DBNullLongGivesTheDefault()
        {
            Assert.Equal(9L, Converters.ToLong(DBNull.Value, 9));
        }

        [Fact]
        public void InvariantDatesRoundTrip()
        {
            DateTime dt = new DateTime(2024, 3, 9, 17, 5, 42);
            string text = Converters.ToDateStringIndependet(dt);
            // The format is month/day/year with a 24-hour clock, whatever the current culture, and
            // ToDateIndependet reads that format back.
            Assert.Equal("03/09/2024 17:05:42", text);
            Assert.Equal(dt, Converters.ToDateIndependet(text));
            // MinValue is written as "", and text that is not a date reads back as MinValue.
            Assert.Equal("", Converters.ToDateStringIndependet(DateTime.MinValue));
            Assert.Equal(DateTime.MinValue, Converters.ToDateIndependet("no date"));
        }
    }

    public class SecurityAndArchiversTests
    {
        static readonly byte[] Key = Encoding.ASCII.GetBytes("0123456789abcdef");

        [Fact]
        public void BlowfishDecodeGivesTheTextBack()
        {
            // The decoded bytes are read as Encoding.Unicode, so the string overload encrypts
            // UTF-16 text. The 3000 extra characters make the input span many cipher blocks.
            string text = "Пароль и текст " + new string('x', 3000);
            byte[] coded = Security.BlowFishEncode(text, Key);
            Assert.NotEqual(Encoding.Unicode.GetBytes(text), coded);
            Assert.Equal(text, Encoding.Unicode.GetString(Security.BlowFishDecode(coded, Key)));
            Assert.Empty(Security.BlowFishDecode(Security.BlowFishEncode(new byte[0], Key), Key));
        }

        [Fact]
        public void Md5IsLowercaseHex()
        {
            Assert.Equal("900150983cd24fb0d6963f7d28e17f72", Security.md5HashCode(Encoding.ASCII.GetBytes("abc")));
            Assert.Equal("d41d8cd98f00b204e9800998ecf8427e", Security.md5HashCode(new byte[0]));
        }

        [Fact]
        public void GZipRoundTrip()
        {
            byte[] data = Enumerable.Range(0, 10000).Select(i => (byte)(i % 251)).ToArray();
            byte[] packed = Archivers.GZip(data);
            // 0x1f 0x8b is the GZip header, so the output is a GZip stream and not raw deflate.
            Assert.Equal(0x1f, packed[0]);
            Assert.Equal(0x8b, packed[1]);
            Assert.Equal(data, Archivers.UnGZip(packed));
            Assert.Empty(Archivers.UnGZip(Archivers.GZip(new byte[0])));
        }
    }

    public class HTTPClientTests
    {
        [Fact]
        public void GetAndPostKeepTheSessionCookie()
        {
            // The server thread sets these before it sends the response, so after each synchronous
            // client call they hold the values from that request.
            string seenCookie = null, seenBody = null;
            using (var server = new WebServer(ctx =>
            {
                seenCookie = ctx.Request.Headers["Cookie"];
                string reply;
                if (ctx.Request.Url.AbsolutePath == "/login")
                {
                    // The server sets two cookies, but the client was built with "SESSID", so only
                    // that cookie is expected to go back.
                    ctx.Response.AppendHeader("Set-Cookie", "SESSID=abc123; path=/");
                    ctx.Response.AppendHeader("Set-Cookie", "OTHER=zzz; path=/");
                    reply = "welcome";
                }
                else
                {
                    seenBody = new StreamReader(ctx.Request.InputStream).ReadToEnd();
                    reply = ctx.Request.HttpMethod + " " + seenBody;
                }
                byte[] b = Encoding.ASCII.GetBytes(reply);
                ctx.Response.ContentLength64 = b.Length;
                ctx.Response.OutputStream.Write(b, 0, b.Length);
            }))
            {
                var client = new HTTPClient("SESSID");
                // Empty data makes a GET, and no cookie is sent because none has been received
                // yet.
                Assert.Equal("welcome", client.GetHTML(server.Url + "login", "", false));
                Assert.Null(seenCookie);

                // Non-empty data makes a POST with that data as the body, and only SESSID from the
                // login reply is sent.
                Assert.Equal("POST a=1&b=2", client.GetHTML(server.Url + "form", "a=1&b=2", false));
                Assert.Equal("SESSID=abc123", seenCookie);
                Assert.Equal("a=1&b=2", seenBody);

                Assert.Equal(Encoding.ASCII.GetBytes("GET "), client.GetBinary(server.Url + "data", "", false));
                Assert.Equal("SESSID=abc123", seenCookie);
            }
        }

        [Fact]
        public void RefusedConnectionGivesEmptyResults()
        {
            var client = new HTTPClient("SESSID");
            string url = "http://127.0.0.1:" + WebServer.FreePort() + "/";
            // A refused connection gives "" or an empty array instead of an exception.
            Assert.Equal("", client.GetHTML(url, "", true));
            Assert.Empty(client.GetBinary(url, "x=1", true));
        }
    }

    sealed class WebServer : IDisposable
    {
        readonly HttpListener listener = new HttpListener();
        public readonly string Url = "http://127.0.0.1:" + FreePort() + "/";

        public WebServer(Action<HttpListenerContext> handle)
        {
            listener.Prefixes.Add(Url);
            listener.Start();
            // GetContext throws once Dispose closes the listener, and the catch then ends the
            // thread. IsBackground keeps the thread from holding the test process open.
            new Thread(() =>
            {
                try
                {
                    while (true)
                    {
                        var ctx = listener.GetContext();
                        handle(ctx);
                        ctx.Response.Close();
                    }
                }
                catch (Exception) { }
            }) { IsBackground = true }.Start();
        }

        public static int FreePort()
        {
            // Port 0 lets the system choose a free port, which is read back before the listener is
            // stopped.
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        public void Dispose() { listener.Close(); }
    }
}
