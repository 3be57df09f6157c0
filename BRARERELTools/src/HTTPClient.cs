using System;
using System.Net;
using System.IO;

namespace BRAREREL.Tools
{
	/// <summary>
	/// Класс реализующий поддержку работы с HTTP с сохранением сессии
	/// </summary>
	public class HTTPClient
	{
		/// <summary>
		/// Holds the last session cookie the server sent, so that later requests from this instance
		/// carry it.
		/// </summary>
		private Cookie Sessid;    // "сессия"
		private string sess_cookie_name;

		/// <summary>
		/// Конструктор класса
		/// </summary>
		/// <param name="session_cookiename">Имя cookie для идентификации сессии</param>
		public HTTPClient(string session_cookiename)
		{
			// This name is the only cookie looked up in responses. Any other cookie the server
			// sets is dropped between requests.
			sess_cookie_name = session_cookiename;
		}

		/// <summary>
		/// Метод выполняет HTTP запрос GET
		/// </summary>
		/// <param name="sUrl">Адрес страницы</param>
		/// <returns>HTTP ответ</returns>
		private HttpWebResponse Request(string sUrl, bool bAutoRedirect)
		{
			try
			{
				HttpWebRequest req = (HttpWebRequest)WebRequest.Create(sUrl); 
				req.AllowAutoRedirect = bAutoRedirect;
				
				// A fresh container for every request means only the stored session cookie is
				// sent, never cookies from earlier responses.
				req.CookieContainer = new CookieContainer();
				if (Sessid != null) req.CookieContainer.Add(Sessid);

				HttpWebResponse resp = (HttpWebResponse)req.GetResponse();
				// Reads the cookies the framework stored in the container for this URI, so that
				// the session cookie can be picked out by name.
				resp.Cookies = req.CookieContainer.GetCookies(req.RequestUri);
				// The stored session is replaced only when the server sends the cookie again.
				// Otherwise the previous one is kept.
				if (resp.Cookies[sess_cookie_name] != null)
				{
					Sessid = resp.Cookies[sess_cookie_name];
				}
				return resp;
			}
			catch (WebException e)
			{
				// Error statuses such as 404 or 500 still give a readable body. Failures without a
				// response, such as DNS or connection errors, give null here.
				return e.Response as HttpWebResponse;
			}
		}

		/// <summary>
		/// Метод выполняет HTTP запрос POST
		/// </summary>
		/// <param name="path">Адрес страницы</param>
		/// <param name="post_body">Тело запроса</param>
		/// <returns>HTTP ответ</returns>
		private HttpWebResponse Request_Post(string path, string post_body, bool bAutoRedirect)
		{
			try
			{
				HttpWebRequest req = (HttpWebRequest)WebRequest.Create(path);
				req.AllowAutoRedirect = bAutoRedirect;

				req.CookieContainer = new CookieContainer();
				if (Sessid != null) req.CookieContainer.Add(Sessid);

				req.Method = "POST";
				req.ContentType = "application/x-www-form-urlencoded";

				// The body is encoded as ASCII, so any non-ASCII character is sent as '?'. Callers
				// must URL-encode values before passing them.
				byte[] bytes = System.Text.Encoding.ASCII.GetBytes(post_body);
				// The content length must be set before the request stream is opened.
				req.ContentLength = bytes.Length;
				Stream stream = req.GetRequestStream();
				stream.Write(bytes, 0, bytes.Length);
				stream.Close();

				HttpWebResponse resp = (HttpWebResponse)req.GetResponse();
				resp.Cookies = req.CookieContainer.GetCookies(req.RequestUri);
				if (resp.Cookies[sess_cookie_name] != null)
				{
					Sessid = resp.Cookies[sess_cookie_name];
				}
				return resp;
			}
			catch (WebException e)
			{
				return e.Response as HttpWebResponse;
			}
		}

		/// <summary>
		/// Метод возвращает код HTML страницы по запрошенному адресу
		/// </summary>
		/// <param name="URL">Адрес страницы</param>
		/// <returns>Код страницы</returns>
		public string GetHTML(string URL, string post_body, bool bAutoRedirect)
		{
			HttpWebResponse resp = null;
			Stream stream = null;
			StreamReader sr = null;

			try
			{
				// A null post_body is not equal to String.Empty, so it takes the POST path.
				if (post_body != String.Empty)
					resp = Request_Post(URL, post_body, bAutoRedirect);
				else
					resp = Request(URL, bAutoRedirect);

				stream = resp.GetResponseStream();
				sr = new StreamReader(stream);

				return sr.ReadToEnd();
			}
			catch (Exception)
			{
				return String.Empty;
			}
			finally
			{
				// Closes in reverse order of opening. The reader, stream and response are each
				// closed even if an earlier step threw.
				if (sr != null) sr.Close();
				if (stream != null) stream.Close();
				if (resp != null) resp.Close();
			}
		}

		/// <summary>
		/// Метод возвращает содержимое ответа по запрошенному адресу
		/// </summary>
		/// <param name="URL">Адрес страницы</param>
		/// <returns>Массив байт</returns>
		public byte[] GetBinary(string URL, string post_body, bool bAutoRedirect)
		{
			HttpWebResponse resp = null;
			Stream stream = null;
			BinaryReader br = null;

			try
			{
				if (post_body != String.Empty)
					resp = Request_Post(URL, post_body, bAutoRedirect);
				else
					resp = Request(URL, bAutoRedirect);

				stream = resp.GetResponseStream();
				br = new BinaryReader(stream);

				// With a known length, reads exactly that many bytes. A length of -1 means the
				// server sent none, so the whole stream is copied instead.
				if (resp.ContentLength >= 0)
					return br.ReadBytes((int)resp.ContentLength);

				MemoryStream ms = new MemoryStream();
				stream.CopyTo(ms);
				return ms.ToArray();
			}
			catch (Exception)
			{
				return new byte[0];
			}
			finally
			{
				if (br != null) br.Close();
				if (stream != null) stream.Close();
				if (resp != null) resp.Close();
			}
		}
	}
}
