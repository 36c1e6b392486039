// Stand-in for Microsoft SQL Server: a small server on 127.0.0.1 that speaks enough of the TDS 7.4
// protocol for SqlClient (pre-login without encryption, login, SQL batches answered with column
// metadata, rows and DONE, failures as ERROR tokens) and answers each batch from a SQLite file
// through the SQLite ODBC driver. T-SQL's "TOP n" is rewritten as SQLite's "LIMIT n".
// Usage: mono SqlServer.exe <port> <database file>
using System;
using System.Collections.Generic;
using System.Data.Odbc;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;

namespace SqlServer
{
	/// <summary>
	/// Serves each accepted client on its own background thread, reading TDS messages and answering
	/// each by its type. A batch's SQL is rewritten by ToSqlite and run on the SQLite file. Its
	/// result goes back as column metadata, rows and a DONE token assembled with Tokens, or as an
	/// error token when anything throws.
	/// </summary>
	public class TdsServer
	{
		private const byte PreLogin = 0x12, Login7 = 0x10, SqlBatch = 0x01, Attention = 0x06, Reply = 0x04;
		private const int PacketSize = 4096;
		private readonly string connectionString;

		public TdsServer(string databaseFile)
		{
			connectionString = "Driver=SQLite3;Database=" + databaseFile;
		}

		public static void Main(string[] args)
		{
			TcpListener listener = new TcpListener(IPAddress.Loopback, int.Parse(args[0]));
			listener.Start();
			TdsServer server = new TdsServer(Path.GetFullPath(args[1]));
			Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" + args[0]);
			while (true)
			{
				TcpClient client = listener.AcceptTcpClient();
				new Thread(() => server.Serve(client)) { IsBackground = true }.Start();
			}
		}

		private void Serve(TcpClient client)
		{
			using (client)
			using (NetworkStream stream = client.GetStream())
			{
				try
				{
					byte type;
					byte[] message;
					while ((message = ReadMessage(stream, out type)) != null)
					{
						if (type == PreLogin)
							Send(stream, PreLoginReply());
						else if (type == Login7)
							Send(stream, LoginReply());
						else if (type == SqlBatch)
							Send(stream, Answer(BatchText(message)));
						else if (type == Attention)
							Send(stream, Done(0x0020, 0));
					}
				}
				catch (IOException)
				{
				}
			}
		}

		/// <summary>Reads packets up to the one marked end of message; null when the client has gone.</summary>
		private static byte[] ReadMessage(Stream stream, out byte type)
		{
			MemoryStream message = new MemoryStream();
			byte[] header = new byte[8];
			type = 0;
			do
			{
				if (!ReadExactly(stream, header, 8))
					return null;
				type = header[0];
				byte[] body = new byte[((header[2] << 8) | header[3]) - 8];
				if (!ReadExactly(stream, body, body.Length))
					return null;
				message.Write(body, 0, body.Length);
			} while ((header[1] & 0x01) == 0);
			return message.ToArray();
		}

		private static bool ReadExactly(Stream stream, byte[] buffer, int count)
		{
			for (int read = 0, n; read < count; read += n)
				if ((n = stream.Read(buffer, read, count - read)) == 0)
					return false;
			return true;
		}

		/// <summary>Sends a reply, split into packets of PacketSize bytes at most.</summary>
		private static void Send(Stream stream, byte[] data)
		{
			byte packetId = 1;
			int offset = 0;
			do
			{
				int length = Math.Min(PacketSize - 8, data.Length - offset);
				bool last = offset + length == data.Length;
				byte[] packet = new byte[length + 8];
				packet[0] = Reply;
				packet[1] = (byte) (last ? 0x01 : 0x00);
				packet[2] = (byte) ((length + 8) >> 8);
				packet[3] = (byte) (length + 8);
				packet[6] = packetId++;
				Array.Copy(data, offset, packet, 8, length);
				stream.Write(packet, 0, packet.Length);
				offset += length;
			} while (offset < data.Length);
			stream.Flush();
		}

		/// <summary>VERSION, ENCRYPTION (not supported), INSTOPT and MARS (off).</summary>
		private static byte[] PreLoginReply()
		{
			return new byte[] {
				0x00, 0, 21, 0, 6,
				0x01, 0, 27, 0, 1,
				0x02, 0, 28, 0, 1,
				0x04, 0, 29, 0, 1,
				0xFF,
				16, 0, 0, 0, 0, 0,
				0x02,
				0x00,
				0x00 };
		}

		private static byte[] LoginReply()
		{
			Tokens t = new Tokens();
			byte[] name = Encoding.Unicode.GetBytes("SqlServer stand-in");
			t.Byte(0xAD).Short(10 + name.Length);
			t.Byte(1).Bytes(0x74, 0x00, 0x00, 0x04);
			t.Byte((byte) (name.Length / 2)).Bytes(name);
			t.Bytes(16, 0, 0, 0);
			t.Bytes(Done(0, 0));
			return t.ToArray();
		}

		private static byte[] Done(int status, long rowCount)
		{
			return new Tokens().Byte(0xFD).Short(status).Short(0xC1).Long(rowCount).ToArray();
		}

		/// <summary>The SQL text of a batch: UTF-16 after the ALL_HEADERS block.</summary>
		private static string BatchText(byte[] message)
		{
			int headers = BitConverter.ToInt32(message, 0);
			return Encoding.Unicode.GetString(message, headers, message.Length - headers);
		}

		public static string ToSqlite(string sql)
		{
			Match top = Regex.Match(sql, @"^\s*SELECT\s+(DISTINCT\s+)?TOP\s+(\d+)\s+(.*?)\s*;?\s*$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
			return top.Success ? "SELECT " + top.Groups[1].Value + top.Groups[3].Value + " LIMIT " + top.Groups[2].Value : sql;
		}

		/// <summary>Runs the batch on SQLite and writes its result, or its failure, as TDS tokens.</summary>
		private byte[] Answer(string sql)
		{
			Tokens t = new Tokens();
			try
			{
				// Each batch opens and closes its own SQLite connection, so, unlike SQL Server,
				// nothing a batch creates in a session, such as a temporary table, is still there
				// for the next batch.
				using (OdbcConnection connection = new OdbcConnection(connectionString))
				{
					connection.Open();
					using (OdbcCommand command = new OdbcCommand(ToSqlite(sql), connection))
					using (OdbcDataReader reader = command.ExecuteReader())
					{
						if (reader.FieldCount == 0)
							return Done(0x0010, reader.RecordsAffected);
						Type[] types = new Type[reader.FieldCount];
						t.Byte(0x81).Short(reader.FieldCount);
						for (int i = 0; i < reader.FieldCount; i++)
						{
							types[i] = reader.GetFieldType(i);
							t.Bytes(0, 0, 0, 0).Short(0x0001);
							// Only four wire types are sent: integers by their width, DateTime,
							// Unicode text for everything else, and an 8-byte float for double,
							// float and decimal alike, so SqlClient sees decimal columns as
							// double, not as the decimal SQL Server would send.
							if (types[i] == typeof(int) || types[i] == typeof(short) || types[i] == typeof(long))
								t.Byte(0x26).Byte((byte) Width(types[i]));
							else if (types[i] == typeof(double) || types[i] == typeof(float) || types[i] == typeof(decimal))
								t.Byte(0x6D).Byte(8);
							else if (types[i] == typeof(DateTime))
								t.Byte(0x6F).Byte(8);
							else
								t.Byte(0xE7).Short(8000).Bytes(0x09, 0x04, 0xD0, 0x00, 0x34);
							byte[] name = Encoding.Unicode.GetBytes(reader.GetName(i));
							t.Byte((byte) (name.Length / 2)).Bytes(name);
						}
						long rows = 0;
						while (reader.Read())
						{
							t.Byte(0xD1);
							for (int i = 0; i < types.Length; i++)
								Value(t, types[i], reader.IsDBNull(i) ? null : reader.GetValue(i));
							rows++;
						}
						t.Bytes(Done(0x0010, rows));
					}
				}
			}
			catch (Exception ex)
			{
				t = new Tokens();
				byte[] text = Encoding.Unicode.GetBytes(ex.Message);
				byte[] server = Encoding.Unicode.GetBytes("SqlServer");
				t.Byte(0xAA).Short(4 + 1 + 1 + 2 + text.Length + 1 + server.Length + 1 + 4);
				// Every failure carries the same error number, state and class, with the
				// exception's message as its text, rather than SQL Server's own error numbering.
				t.Int(50000).Byte(1).Byte(16).Short(text.Length / 2).Bytes(text);
				t.Byte((byte) (server.Length / 2)).Bytes(server).Byte(0).Int(1);
				t.Bytes(Done(0x0002, 0));
			}
			return t.ToArray();
		}

		private static int Width(Type type)
		{
			return type == typeof(short) ? 2 : type == typeof(long) ? 8 : 4;
		}

		private static void Value(Tokens t, Type type, object value)
		{
			if (type == typeof(int) || type == typeof(short) || type == typeof(long))
			{
				if (value == null)
					t.Byte(0);
				else if (Width(type) == 2)
					t.Byte(2).Short(Convert.ToInt16(value));
				else if (Width(type) == 4)
					t.Byte(4).Int(Convert.ToInt32(value));
				else
					t.Byte(8).Long(Convert.ToInt64(value));
			}
			else if (type == typeof(double) || type == typeof(float) || type == typeof(decimal))
			{
				if (value == null)
					t.Byte(0);
				else
					t.Byte(8).Bytes(BitConverter.GetBytes(Convert.ToDouble(value)));
			}
			else if (type == typeof(DateTime))
			{
				if (value == null)
					t.Byte(0);
				else
				{
					DateTime date = (DateTime) value;
					t.Byte(8).Int((date.Date - new DateTime(1900, 1, 1)).Days).Int((int) Math.Round(date.TimeOfDay.TotalMilliseconds * 0.3));
				}
			}
			else if (value == null)
				t.Short(0xFFFF);
			else
			{
				byte[] text = Encoding.Unicode.GetBytes(Convert.ToString(value));
				t.Short(text.Length).Bytes(text);
			}
		}

		/// <summary>A growing token stream, little-endian as TDS tokens are.</summary>
		private class Tokens
		{
			private readonly List<byte> bytes = new List<byte>();

			public Tokens Byte(byte value) { bytes.Add(value); return this; }
			public Tokens Bytes(params byte[] values) { bytes.AddRange(values); return this; }
			public Tokens Short(int value) { return Bytes((byte) value, (byte) (value >> 8)); }
			public Tokens Int(int value) { return Bytes(BitConverter.GetBytes(value)); }
			public Tokens Long(long value) { return Bytes(BitConverter.GetBytes(value)); }
			public byte[] ToArray() { return bytes.ToArray(); }
		}
	}
}
