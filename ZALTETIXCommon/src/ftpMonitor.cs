/*
 * Times an FTP server's answer to a directory listing (NLST) made with the given credentials and
 * passive setting, and returns the result as a MonitorResponse. ReplyTime covers the wait for
 * GetResponse. When CheckContent is set, the listing is also read, its read time goes into
 * LoadTime, and its size and hash are recorded. Any failure becomes ALERT_ERROR with the exception
 * message.
 */
using System;
using System.IO;
using System.Net;
using System.Text;

namespace ZALTETIX.Common {
	/// <summary>
	/// Checks availability of an FTP server by listing a directory.
	/// </summary>
	public sealed class ftpMonitor {
		public static MonitorResponse Check(string URL, bool UsePassive, bool CheckContent, string UserName, string Password) {
			MonitorResponse response = new MonitorResponse();
			FtpWebResponse ftpResponse = null;
			Stream responseStream = null;
			StreamReader reader = null;
			try {
				int start = Environment.TickCount;
				FtpWebRequest request = (FtpWebRequest)WebRequest.Create(URL);
				request.UsePassive = UsePassive;
				request.Method = "NLST";
				request.Credentials = new NetworkCredential(UserName, Password);
				ftpResponse = (FtpWebResponse)request.GetResponse();
				int end = Environment.TickCount;
				response.ReplyTime = end - start;
				// Only the 125 and 150 replies, which open the data transfer, count as success.
				if (ftpResponse.StatusCode == FtpStatusCode.DataAlreadyOpen || ftpResponse.StatusCode == FtpStatusCode.OpeningData) {
					// Times are in milliseconds from Environment.TickCount; a zero reading is
					// raised to 1, so a successful check never reports 0.
					if (response.ReplyTime == 0)
						response.ReplyTime = 1;
					response.StatusCode = StatusCode.OK;
					if (CheckContent) {
						start = Environment.TickCount;
						responseStream = ftpResponse.GetResponseStream();
						reader = new StreamReader(responseStream);
						// The listing is decoded by StreamReader and re-encoded as ASCII, so any
						// non-ASCII character becomes '?' before the size and hash are taken.
						byte[] content = Encoding.ASCII.GetBytes(reader.ReadToEnd());
						end = Environment.TickCount;
						response.LoadTime = end - start;
						if (response.LoadTime == 0)
							response.LoadTime = 1;
						response.ContentSize = content.Length;
						response.HashCode = BRAREREL.Tools.Security.md5HashCode(content);
					}
				} else {
					response.StatusCode = StatusCode.ALERT_ERROR;
				}
				response.StatusDescription = ftpResponse.StatusDescription;
			} catch (WebException ex) {
				response.StatusCode = StatusCode.ALERT_ERROR;
				response.StatusDescription = ex.Message;
			} catch (Exception ex) {
				LogFile.Write(ex.Message);
				response.StatusCode = StatusCode.ALERT_ERROR;
				response.StatusDescription = ex.Message;
			} finally {
				if (reader != null)
					reader.Close();
				if (responseStream != null)
					responseStream.Close();
				if (ftpResponse != null)
					ftpResponse.Close();
			}
			return response;
		}
	}
}
