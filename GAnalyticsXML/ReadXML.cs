using System;
using System.Globalization;
using System.IO;
using System.Net;
using System.Text;
using System.Web;
using System.Xml;
using Newtonsoft.Json.Linq;

namespace GAnalyticsXML
{
	/// <summary>
	/// Sends the API's requests: signs in with the user name and password, asks for the URL with the
	/// token it got, and raises WebResult once a request with the JSON reply as an XmlDocument, or
	/// with the exception when the request failed.
	/// </summary>
	public class ReadXML
	{
		public delegate void WebResultEventHandler(XmlDocument doc, Exception ex);

		public event WebResultEventHandler WebResult;

		private string _token;

		public void SendRequest(string url, string user, string password, string proxyServer, string proxyUser, string proxyPassword)
		{
			XmlDocument doc;
			try
			{
				if (_token == null)
					_token = SignIn(user, password, proxyServer, proxyUser, proxyPassword);
				var request = CreateRequest(url, proxyServer, proxyUser, proxyPassword);
				request.Headers.Add("Authorization", "GoogleLogin auth=" + _token);
				doc = ToXml(JObject.Parse(Read(request)));
			}
			catch (Exception ex)
			{
				WebResult?.Invoke(null, ex);
				return;
			}
			WebResult?.Invoke(doc, null);
		}

		/// <summary>
		/// Posts the user name and password and returns the "Auth=" token of the reply.
		/// </summary>
		private static string SignIn(string user, string password, string proxyServer, string proxyUser, string proxyPassword)
		{
			var request = CreateRequest(My.MySettings.Default.SignInAddress, proxyServer, proxyUser, proxyPassword);
			byte[] form = Encoding.UTF8.GetBytes(string.Format("accountType=GOOGLE&Email={0}&Passwd={1}&service=analytics&source=GAnalyticsXML", HttpUtility.UrlEncode(user), HttpUtility.UrlEncode(password)));
			request.Method = "POST";
			request.ContentType = "application/x-www-form-urlencoded";
			using (var stream = request.GetRequestStream())
				stream.Write(form, 0, form.Length);
			foreach (string line in Read(request).Split('\n'))
			{
				if (line.StartsWith("Auth="))
					return line.Substring(5).Trim();
			}
			throw new Exception("The sign-in gave no token.");
		}

		private static HttpWebRequest CreateRequest(string url, string proxyServer, string proxyUser, string proxyPassword)
		{
			var request = (HttpWebRequest)WebRequest.Create(url);
			if (!string.IsNullOrEmpty(proxyServer))
			{
				request.Proxy = new WebProxy(proxyServer);
				if (!string.IsNullOrEmpty(proxyUser))
					request.Proxy.Credentials = new NetworkCredential(proxyUser, proxyPassword);
			}
			return request;
		}

		/// <summary>
		/// The reply's text. A refused request throws with the reason the reply gives: the API's
		/// error message, or the sign-in's "Error=" line.
		/// </summary>
		private static string Read(HttpWebRequest request)
		{
			try
			{
				using (var response = request.GetResponse())
				using (var reader = new StreamReader(response.GetResponseStream()))
					return reader.ReadToEnd();
			}
			catch (WebException ex) when (ex.Response != null)
			{
				string body;
				using (var reader = new StreamReader(ex.Response.GetResponseStream()))
					body = reader.ReadToEnd();
				string reason = body.StartsWith("{") ? (string)JObject.Parse(body).SelectToken("error.message") : body.Trim();
				throw new Exception(string.Format("{0} {1}", ex.Message, reason), ex);
			}
		}

		/// <summary>
		/// One element a property, named in lower case without the "ga:" prefix; an array gives one
		/// element of its property's name an item.
		/// </summary>
		private static XmlDocument ToXml(JObject json)
		{
			var doc = new XmlDocument();
			Append(doc, doc, "root", json);
			return doc;
		}

		private static void Append(XmlDocument doc, XmlNode parent, string name, JToken token)
		{
			if (token is JArray)
			{
				foreach (var item in token)
					Append(doc, parent, name, item);
				return;
			}
			var element = doc.CreateElement(XmlConvert.EncodeLocalName(name.Replace("ga:", "").ToLowerInvariant()));
			parent.AppendChild(element);
			if (token is JObject)
			{
				foreach (var property in ((JObject)token).Properties())
					Append(doc, element, property.Name, property.Value);
			}
			else
				element.InnerText = ((JValue)token).ToString(CultureInfo.InvariantCulture);
		}
	}
}
