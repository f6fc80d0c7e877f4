// SQL Server stand-in for 002_FormAuthWithDB, as no SQL Server can be had on this host.
// It loads the T-SQL script named on its command line into an in-memory SQLite database,
// listens on 127.0.0.1:1433 and speaks the part of TDS 7.4 that System.Data.SqlClient needs to
// call a stored procedure without encryption: PRELOGIN, LOGIN7 (a login that the script creates,
// with its password, is taken; any other is refused) and RPC
// requests with varchar parameters, whose procedure's SELECT runs in SQLite with them bound.
// Build: mcs -r:System.Data -r:Mono.Data.Sqlite SqlServerStub.cs; run: mono SqlServerStub.exe SCRIPT
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using Mono.Data.Sqlite;

class SqlServerStub
{
	static readonly SqliteConnection db = new SqliteConnection("Data Source=:memory:");
	static readonly Dictionary<string, string> procedures = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
	static readonly Dictionary<string, string> logins = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
	// The server's default collation, Latin1_General_CI_AS: varchar values travel in code page 1252.
	static readonly byte[] collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
	static readonly Encoding varchar = Encoding.GetEncoding(1252);

	static void Main(string[] args)
	{
		const RegexOptions options = RegexOptions.IgnoreCase | RegexOptions.Singleline;
		db.Open();
		foreach (string batch in Regex.Split(File.ReadAllText(args[0]), @"^\s*GO\s*$", options | RegexOptions.Multiline))
		{
			Match procedure = Regex.Match(batch, @"^\s*CREATE\s+PROC(?:EDURE)?\s+(\w+).*?\bAS\b(.*)", options);
			Match login = Regex.Match(batch, @"^\s*CREATE\s+LOGIN\s+(\w+)\s+WITH\s+PASSWORD\s*=\s*'([^']*)'", options);
			if (procedure.Success)
				procedures[procedure.Groups[1].Value] = procedure.Groups[2].Value;
			else if (login.Success)
				logins[login.Groups[1].Value] = login.Groups[2].Value;
			else if (!Regex.IsMatch(batch, @"^\s*(CREATE\s+(DATABASE|USER)\b|USE\b|GRANT\b|$)", options))
				new SqliteCommand(batch, db).ExecuteNonQuery();
		}
		TcpListener listener = new TcpListener(IPAddress.Loopback, 1433);
		listener.Start();
		while (true)
		{
			TcpClient client = listener.AcceptTcpClient();
			new Thread(() => Serve(client)).Start();
		}
	}

	static void Serve(TcpClient client)
	{
		using (client)
		using (NetworkStream stream = client.GetStream())
		{
			int type;
			string refused;
			for (byte[] message; (message = Receive(stream, out type)) != null; )
			{
				MemoryStream reply = new MemoryStream();
				BinaryWriter w = new BinaryWriter(reply, Encoding.Unicode);
				if (type == 0x12) // PRELOGIN: VERSION and ENCRYPTION (not supported), then the terminator
					w.Write(new byte[] { 0, 0, 11, 0, 6, 1, 0, 17, 0, 1, 0xFF, 14, 0, 0, 0, 0, 0, 2 });
				else if (type == 0x10 && (refused = Refused(message)) != null) // LOGIN7 refused: ERROR 18456, DONE with its error bit
				{
					w.Write((byte)0xAA);
					w.Write((short)(4 + 1 + 1 + 2 + refused.Length * 2 + 1 + 1 + 4));
					w.Write(18456);
					w.Write(new byte[] { 1, 14 });
					w.Write((short)refused.Length);
					w.Write(refused.ToCharArray());
					w.Write(new byte[] { 0, 0, 0, 0, 0, 0 }); // no server or procedure name, line 0
					Done(w, 0xFD, 2);
				}
				else if (type == 0x10) // LOGIN7: ENVCHANGE collation, LOGINACK for TDS 7.4, DONE
				{
					w.Write(new byte[] { 0xE3, 8, 0, 7, 5 });
					w.Write(collation);
					w.Write((byte)0);
					w.Write((byte)0xAD);
					w.Write((short)(1 + 4 + 1 + 2 * 4 + 4));
					w.Write(new byte[] { 1, 0x74, 0, 0, 4, 4 });
					w.Write("stub".ToCharArray());
					w.Write(new byte[] { 14, 0, 0, 0 });
					Done(w, 0xFD);
				}
				else if (type == 0x03)
					Call(message, w);
				else
					return;
				Send(stream, reply.ToArray());
			}
		}
	}

	// LOGIN7's user name and password, whose bytes travel XORed with 0xA5 after their halves swap;
	// null for a login that the script created, else the message that refuses it.
	static string Refused(byte[] m)
	{
		string user = Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, 40), BitConverter.ToUInt16(m, 42) * 2);
		byte[] password = new byte[BitConverter.ToUInt16(m, 46) * 2];
		int at = BitConverter.ToUInt16(m, 44);
		for (int i = 0; i < password.Length; i++)
		{
			int b = m[at + i] ^ 0xA5;
			password[i] = (byte)(b << 4 | b >> 4);
		}
		string expected;
		if (logins.TryGetValue(user, out expected) && expected == Encoding.Unicode.GetString(password))
			return null;
		return "Login failed for user '" + user + "'.";
	}

	// An RPC request: the stored procedure's name and its varchar parameters, answered with the
	// procedure's result set, whose values must be integers.
	static void Call(byte[] m, BinaryWriter w)
	{
		int p = BitConverter.ToInt32(m, 0); // past ALL_HEADERS
		int length = BitConverter.ToUInt16(m, p);
		SqliteCommand command = new SqliteCommand(procedures[Encoding.Unicode.GetString(m, p + 2, length * 2)], db);
		for (p += 2 + length * 2 + 2; p < m.Length; )
		{
			string name = Encoding.Unicode.GetString(m, p + 1, m[p] * 2);
			p += 1 + m[p] * 2 + 1;
			if (m[p] != 0xA7)
				throw new NotSupportedException("parameter type " + m[p]);
			length = BitConverter.ToUInt16(m, p + 8);
			p += 10;
			command.Parameters.AddWithValue(name, length == 0xFFFF ? (object)DBNull.Value : varchar.GetString(m, p, length));
			if (length != 0xFFFF)
				p += length;
		}
		lock (db)
			using (SqliteDataReader reader = command.ExecuteReader())
			{
				w.Write((byte)0x81);
				w.Write((short)reader.FieldCount);
				for (int i = 0; i < reader.FieldCount; i++)
					w.Write(new byte[] { 0, 0, 0, 0, 1, 0, 0x26, 8, 0 }); // nullable bigint, no name
				while (reader.Read())
				{
					w.Write((byte)0xD1);
					for (int i = 0; i < reader.FieldCount; i++)
						if (reader.IsDBNull(i))
							w.Write((byte)0);
						else
						{
							w.Write((byte)8);
							w.Write(reader.GetInt64(i));
						}
				}
			}
		Done(w, 0xFE);
	}

	// A DONE-type token with its status (2: an error came before it) and no row count.
	static void Done(BinaryWriter w, byte token, short status = 0)
	{
		w.Write(token);
		w.Write(status);
		w.Write(new byte[10]);
	}

	static byte[] Receive(Stream stream, out int type)
	{
		MemoryStream message = new MemoryStream();
		byte[] header = new byte[8];
		type = 0;
		do
		{
			if (!Fill(stream, header))
				return null;
			byte[] body = new byte[(header[2] << 8 | header[3]) - 8];
			if (!Fill(stream, body))
				return null;
			message.Write(body, 0, body.Length);
		} while ((header[1] & 1) == 0);
		type = header[0];
		return message.ToArray();
	}

	static bool Fill(Stream stream, byte[] buffer)
	{
		for (int n = 0, read; n < buffer.Length; n += read)
			if ((read = stream.Read(buffer, n, buffer.Length - n)) == 0)
				return false;
		return true;
	}

	// One tabular-result packet: type 4, end of message, big-endian length.
	static void Send(Stream stream, byte[] body)
	{
		int length = body.Length + 8;
		stream.Write(new byte[] { 4, 1, (byte)(length >> 8), (byte)length, 0, 0, 1, 0 }, 0, 8);
		stream.Write(body, 0, body.Length);
	}
}
