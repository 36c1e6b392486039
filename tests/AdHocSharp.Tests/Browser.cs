/*
 * Sends test requests through Send, where each of Get, Post and Popup ends. Send uses the shared
 * cookie container, replaces Url, Body, Html, ContentType and Disposition with those of the
 * response, and returns the same Browser. Post reads its form from the current Html, so it needs a
 * page with a form loaded first, and relative URLs resolve against the last response's Url.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;

namespace AdHocSharp.Tests
{
	/// <summary>
	/// Drives the started host as a browser would: keeps the session cookie, and posts a page's form
	/// with its hidden fields, text boxes, text areas, checked boxes and selected options.
	/// </summary>
	public class Browser
	{
		public const string Host = "http://127.0.0.1:8080";
		private CookieContainer cookies = new CookieContainer();
		public Uri Url = new Uri(Host + "/");
		public string Html = "", ContentType = "", Disposition = "";
		public byte[] Body = new byte[0];

		public Browser Get(string url)
		{
			return Send(new Uri(Url, url), null);
		}

		/// <summary>Opens url in a new window of the same session, as a popup does.</summary>
		public Browser Popup(string url)
		{
			// The new Browser shares the same cookie container object and starts from the opener's
			// Url, so both windows stay in one session while the opener keeps its own page.
			return new Browser { cookies = cookies, Url = Url }.Get(url);
		}

		/// <summary>Posts the page's form; each (name, value) pair replaces the fields of that name, a null value drops them.</summary>
		public Browser Post(params string[] pairs)
		{
			List<KeyValuePair<string, string>> form = new List<KeyValuePair<string, string>>();
			// Fields are taken in document order, and only hidden, text, checked checkbox, select
			// and textarea fields are sent. A submit button therefore counts only when passed in
			// pairs, the way a browser sends just the clicked one.
			foreach (Match m in Regex.Matches(Html, @"<input\s[^>]*>|<select\s.*?</select>|<textarea\s[^>]*>.*?</textarea>", RegexOptions.Singleline))
			{
				string tag = m.Value, name = Attribute(tag, "name"), type = Attribute(tag, "type");
				if (name == null)
					continue;
				if (tag.StartsWith("<select"))
				{
					Match option = Regex.Match(tag, @"<option[^>]*selected[^>]*>");
					// When no option is marked selected, the first option is sent, as a browser
					// would.
					option = option.Success ? option : Regex.Match(tag, "<option[^>]*>");
					if (option.Success)
						form.Add(new KeyValuePair<string, string>(name, Attribute(option.Value, "value")));
				}
				else if (tag.StartsWith("<textarea"))
					form.Add(new KeyValuePair<string, string>(name, HttpUtility.HtmlDecode(Regex.Match(tag, @">(.*)</textarea>", RegexOptions.Singleline).Groups[1].Value.TrimStart('\r', '\n'))));
				else if (type == "hidden" || type == "text" || (type == "checkbox" && tag.Contains("checked")))
					form.Add(new KeyValuePair<string, string>(name, Attribute(tag, "value") ?? "on"));
			}
			// Every given name is dropped before any pair is added, so a name given twice sends
			// both values, one for each checked box, instead of the second value replacing the
			// first.
			for (int i = 0; i < pairs.Length; i += 2)
				form.RemoveAll(f => f.Key == pairs[i]);
			for (int i = 0; i < pairs.Length; i += 2)
				if (pairs[i + 1] != null)
					form.Add(new KeyValuePair<string, string>(pairs[i], pairs[i + 1]));
			StringBuilder data = new StringBuilder();
			foreach (KeyValuePair<string, string> f in form)
				data.Append(data.Length == 0 ? "" : "&").Append(HttpUtility.UrlEncode(f.Key) + "=" + HttpUtility.UrlEncode(f.Value));
			string action = Attribute(Regex.Match(Html, "<form[^>]*>").Value, "action");
			return Send(new Uri(Url, action), data.ToString());
		}

		private static string Attribute(string tag, string name)
		{
			Match m = Regex.Match(tag, @"\s" + name + "=\"([^\"]*)\"");
			return m.Success ? HttpUtility.HtmlDecode(m.Groups[1].Value) : null;
		}

		private Browser Send(Uri url, string data)
		{
			HttpWebRequest request = (HttpWebRequest) WebRequest.Create(url);
			request.CookieContainer = cookies;
			if (data != null)
			{
				request.Method = "POST";
				request.ContentType = "application/x-www-form-urlencoded";
				byte[] bytes = Encoding.UTF8.GetBytes(data);
				using (Stream s = request.GetRequestStream())
					s.Write(bytes, 0, bytes.Length);
			}
			HttpWebResponse response;
			try
			{
				// An HTTP error that has a response body is rethrown with that page's text, tags
				// stripped, so a failing test shows the server's message; an error without a
				// response propagates unchanged.
				response = (HttpWebResponse) request.GetResponse();
			}
			catch (WebException ex) when (ex.Response != null)
			{
				using (StreamReader r = new StreamReader(ex.Response.GetResponseStream()))
					throw new Exception(url + " failed: " + Regex.Replace(r.ReadToEnd(), "<[^>]*>", " "));
			}
			using (response)
			using (MemoryStream body = new MemoryStream())
			{
				response.GetResponseStream().CopyTo(body);
				Body = body.ToArray();
				// ResponseUri is the address after any redirect, so later relative URLs resolve
				// against the page actually shown.
				Url = response.ResponseUri;
				ContentType = response.ContentType;
				Disposition = response.Headers["Content-Disposition"] ?? "";
				Html = Encoding.UTF8.GetString(Body);
			}
			return this;
		}

		/// <summary>The value of the input named name.</summary>
		public string Field(string name)
		{
			return Attribute(Regex.Match(Html, "<input[^>]*\\sname=\"" + name + "\"[^>]*>").Value, "value");
		}

		/// <summary>The text inside the element with this id.</summary>
		public string Text(string id)
		{
			return HttpUtility.HtmlDecode(Regex.Match(Html, "id=\"" + id + "\"[^>]*>([^<]*)<").Groups[1].Value).Trim();
		}
	}
}
