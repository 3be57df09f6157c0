/*
 * Fetches a URL with caching and keep-alive turned off and optional Basic, Digest or Negotiate
 * credentials, and times how long the response takes. When CheckContent is set on a successful
 * response, the body is also read to record its load time, size, MD5 hash, type and bytes. Every
 * exception is turned into ALERT_ERROR with its message, and the response is closed in finally.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Cache;
using System.Security.Cryptography.X509Certificates;
using BRAREREL.Tools;

namespace ZALTETIX.Common
{
    /// <summary>
    /// Check installs this as the process-wide certificate policy through ServicePointManager.
    /// </summary>
    public class ValidCertificatePolicy : ICertificatePolicy
    {
        public ValidCertificatePolicy()
        {}
	    
        /// <summary>
        /// Only certificates with no reported problem (0) pass, so invalid certificates still fail
        /// the request.
        /// </summary>
        public bool CheckValidationResult(ServicePoint sp,
                                          X509Certificate cert,
                                          WebRequest req,
                                          int problem)
        {
            return problem == 0;
        }
    }
    public sealed class httpMonitor
    {
        public static MonitorResponse Check(string URL, string UserName, string Password, bool CheckContent)
        {
            int StartTime = 0;
            int EndTime = 0;
            MonitorResponse rs = new MonitorResponse();
            HttpWebResponse response = null;
            
            // This setting is process-wide, so it applies to every request in the application, not
            // just this one.
            ServicePointManager.CertificatePolicy = new ValidCertificatePolicy();
            
            try
            {
                HttpWebRequest request = (HttpWebRequest)HttpWebRequest.Create(URL);
                // Caching is turned off so that each check reaches the server rather than a local
                // cache.
                request.CachePolicy = new HttpRequestCachePolicy(HttpRequestCacheLevel.NoCacheNoStore);
                // With keep-alive off, each check opens a new connection, so the reply time
                // includes connection setup.
                request.KeepAlive = false;
                request.AllowAutoRedirect = true;

                // Credentials are attached only when both values differ from the empty string. The
                // same credential is then offered under three schemes, and the scheme used is the
                // one matching the server's challenge.
                if (UserName != string.Empty && Password != string.Empty)
                {
                    CredentialCache cCache = new CredentialCache();
                    cCache.Add(new Uri(URL),
                                "Basic",
                                new NetworkCredential(UserName, Password));
                    cCache.Add(new Uri(URL),
                                "Digest",
                                new NetworkCredential(UserName, Password));
                    cCache.Add(new Uri(URL),
                                "Negotiate",
                                new NetworkCredential(UserName, Password));
                    request.Credentials = cCache;
                }

                StartTime = Environment.TickCount;
                response = (HttpWebResponse)request.GetResponse();
                EndTime = Environment.TickCount;
                
                rs.ReplyTime = EndTime - StartTime;

                // A status code of 400 or above is an error, and in that case the body is not
                // read.
                if ((int)response.StatusCode >= 400)
                {
                    rs.StatusCode = StatusCode.ALERT_ERROR;
                }
                else
                {
                    // A response faster than one tick is reported as 1 ms rather than 0.
                    if (rs.ReplyTime == 0) rs.ReplyTime = 1;
                    rs.StatusCode = StatusCode.OK;

                    if (CheckContent)
                    {
                        StartTime = Environment.TickCount;
                        byte[] buffer = GetContent(response);
                        EndTime = Environment.TickCount;

                        // LoadTime covers only reading the body, not waiting for the headers.
                        rs.LoadTime = EndTime - StartTime;                        
                        if (rs.LoadTime == 0) rs.LoadTime = 1;

                        rs.ContentSize = buffer.Length;
                        rs.HashCode = Security.md5HashCode(buffer);
                        rs.ContentType = response.ContentType;
                        rs.Content = buffer;
                    }
                }

                // The description is set for both the error branch and the success branch.
                rs.StatusDescription = response.StatusDescription;

            }
            catch (WebException wex)
            {
                rs.StatusCode = StatusCode.ALERT_ERROR;
                rs.StatusDescription = wex.Message;
                if (wex.Response != null)
                {
                    // The error response is closed so that its connection is released.
                    wex.Response.Close();
                }
            }
            catch (Exception ex)
            {
                rs.StatusCode = StatusCode.ALERT_ERROR;
                rs.StatusDescription = ex.Message;
            }
            finally
            {
                if (response != null)
                {
                    response.Close();
                }
            }
            return rs;
        }
        /// <summary>
        /// When the length is known, reads that many bytes as raw data. When it is unknown (-1) or
        /// 0, reads the body as text and re-encodes it as ASCII, so non-ASCII characters become '?'
        /// and the size counts the re-encoded bytes rather than the bytes on the wire.
        /// </summary>
        internal static byte[] GetContent(HttpWebResponse rp)
        {
            byte[] bData;
            Stream responseStream = null;
            BinaryReader binReader = null;

            responseStream = rp.GetResponseStream();

            if (rp.ContentLength > 0)
            {
                binReader = new BinaryReader(responseStream);
                // ReadBytes returns fewer bytes than ContentLength if the stream ends early.
                bData = binReader.ReadBytes((int)rp.ContentLength);
            }
            else
            {
                using (StreamReader readStream = new StreamReader(responseStream))
                {
                    bData = System.Text.Encoding.ASCII.GetBytes(readStream.ReadToEnd());
                }
            }
            return bData;
        }
        
    }
}
