// Stand-in for the word-processing library Aspose.Word: opens a Rich Text document (which Word and
// LibreOffice open as .doc), mail-merges a DataTable into its MERGEFIELD fields and saves it.
using System;
using System.Data;
using System.Globalization;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;

namespace Aspose.Word
{
	public enum SaveFormat { Doc }

	public class Word
	{
		public Document Open(string fileName)
		{
			return new Document(File.ReadAllText(fileName, Encoding.Default));
		}
	}

	public class Document
	{
		internal string Rtf;
		public readonly MailMerge MailMerge;

		/// <summary>An empty document.</summary>
		public Document() : this("{\\rtf1\\ansi\\deff0{\\fonttbl{\\f0 Arial;}}\r\n\\pard\\f0\\fs22\\par\r\n}\r\n")
		{
		}

		internal Document(string rtf)
		{
			Rtf = rtf;
			MailMerge = new MailMerge(this);
		}

		public void Save(Stream stream, SaveFormat format)
		{
			byte[] bytes = Encoding.ASCII.GetBytes(Rtf);
			stream.Write(bytes, 0, bytes.Length);
		}

		/// <summary>Places the PNG picture in fileName at the end of the document, at its size in pixels.</summary>
		public void InsertImage(string fileName)
		{
			byte[] png = File.ReadAllBytes(fileName);
			int width = (png[16] << 24) | (png[17] << 16) | (png[18] << 8) | png[19];
			int height = (png[20] << 24) | (png[21] << 16) | (png[22] << 8) | png[23];
			StringBuilder pict = new StringBuilder("\\pard{\\pict\\pngblip\\picw" + width + "\\pich" + height
				+ "\\picwgoal" + width * 15 + "\\pichgoal" + height * 15 + "\r\n");
			foreach (byte b in png)
				pict.Append(b.ToString("x2"));
			Rtf = Rtf.Insert(BodyEnd(), pict.Append("}\\par\r\n").ToString());
		}

		/// <summary>Index of the first character of the body, after the header groups (fonts, colours, styles, info).</summary>
		internal int BodyStart()
		{
			Match m = Regex.Match(Rtf, @"\\(pard|sectd|plain)\b");
			return m.Success ? m.Index : Rtf.IndexOf('{', 1);
		}

		/// <summary>Index of the closing brace of the whole document.</summary>
		internal int BodyEnd()
		{
			return Rtf.LastIndexOf('}');
		}
	}

	public class MailMerge
	{
		private readonly Document document;

		internal MailMerge(Document document)
		{
			this.document = document;
		}

		/// <summary>Writes the template's body once per row, each field filled with that row's value.</summary>
		public void Execute(DataTable table)
		{
			string rtf = document.Rtf;
			int start = document.BodyStart(), end = document.BodyEnd();
			string body = rtf.Substring(start, end - start);
			StringBuilder merged = new StringBuilder();
			foreach (DataRow row in table.Rows)
			{
				if (merged.Length > 0)
					merged.Append("\\page\r\n");
				merged.Append(ReplaceFields(body, name => table.Columns.Contains(name) ? Escape(Text(row[name])) : null));
			}
			document.Rtf = rtf.Substring(0, start) + merged + rtf.Substring(end);
		}

		/// <summary>Removes the merge fields that no column filled.</summary>
		public void DeleteFields()
		{
			document.Rtf = ReplaceFields(document.Rtf, name => "");
		}

		/// <summary>Replaces each MERGEFIELD group with what replace gives for its name; null keeps it.</summary>
		private static string ReplaceFields(string rtf, Func<string, string> replace)
		{
			StringBuilder sb = new StringBuilder();
			int from = 0;
			for (int at = rtf.IndexOf("{\\field", from); at >= 0; at = rtf.IndexOf("{\\field", from))
			{
				int close = GroupEnd(rtf, at);
				Match name = Regex.Match(rtf.Substring(at, close - at), @"MERGEFIELD\s+""?([^\s""\\}]+)");
				string value = name.Success ? replace(name.Groups[1].Value) : null;
				sb.Append(rtf, from, at - from).Append(value ?? rtf.Substring(at, close + 1 - at));
				from = close + 1;
			}
			return sb.Append(rtf, from, rtf.Length - from).ToString();
		}

		/// <summary>Index of the brace that closes the group opened at open.</summary>
		private static int GroupEnd(string rtf, int open)
		{
			int depth = 0;
			for (int i = open; i < rtf.Length; i++)
			{
				if (rtf[i] == '\\')
					i++;
				else if (rtf[i] == '{')
					depth++;
				else if (rtf[i] == '}' && --depth == 0)
					return i;
			}
			return rtf.Length - 1;
		}

		private static string Text(object value)
		{
			if (value is DateTime && ((DateTime) value).TimeOfDay == TimeSpan.Zero)
				return ((DateTime) value).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture);
			return Convert.ToString(value, CultureInfo.InvariantCulture);
		}

		internal static string Escape(string text)
		{
			StringBuilder sb = new StringBuilder();
			foreach (char c in text)
			{
				if (c == '\\' || c == '{' || c == '}')
					sb.Append('\\').Append(c);
				else if (c == '\n')
					sb.Append("\\line ");
				else if (c > 127)
					sb.Append("\\u" + (short) c + "?");
				else if (c != '\r')
					sb.Append(c);
			}
			return sb.ToString();
		}
	}
}
