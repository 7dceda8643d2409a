// Stand-in for SQL Server / MSDE, which can't be had on Linux: a TDS server on the loopback that
// answers the program's System.Data.SqlClient (login, SQL batches, transactions) and keeps each
// database in its own SQLite file in a data folder.
// Usage: mono SqlServer.exe <dataDir> <port>
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Mono.Data.Sqlite;

namespace SqlServerStandIn
{
	public class Program
	{
		public static int Main(string[] args)
		{
			if(args.Length != 2)
			{
				Console.Error.WriteLine("usage: mono SqlServer.exe <dataDir> <port>");
				return 2;
			}
			string dataDir = Path.GetFullPath(args[0]);
			Directory.CreateDirectory(dataDir);
			SqlFunctions.Register();

			TcpListener listener = new TcpListener(IPAddress.Loopback, int.Parse(args[1]));
			listener.Start();
			Console.WriteLine("SQL Server stand-in listening on 127.0.0.1," + args[1] + ", data in " + dataDir);
			while(true)
			{
				TcpClient client = listener.AcceptTcpClient();
				Session session = new Session(client, dataDir);
				Thread thread = new Thread(session.Run);
				thread.IsBackground = true;
				thread.Start();
			}
		}
	}

	/// <summary>
	/// One client connection: its TDS messages in, their replies out, and its own SQLite connection
	/// (so that #temp tables and transactions belong to the connection, as on SQL Server).
	/// </summary>
	public class Session
	{
		private const byte DoneMore = 0x01, DoneError = 0x02, DoneCount = 0x10, DoneAttn = 0x20;
		private static long transactionIds;

		private TcpClient client;
		private NetworkStream stream;
		private string dataDir;
		private SqliteConnection db;
		private SqliteTransaction transaction;
		private long transactionId;

		public Session(TcpClient client, string dataDir)
		{
			this.client = client;
			this.dataDir = dataDir;
		}

		public void Run()
		{
			try
			{
				stream = client.GetStream();
				byte type;
				byte[] message;
				while(ReadMessage(out type, out message))
				{
					TokenWriter reply = new TokenWriter();
					switch(type)
					{
						case 0x12: Prelogin(reply); break;
						case 0x10: Login(message, reply); break;
						case 0x01: Batch(message, reply); break;
						case 0x0E: TransactionRequest(message, reply); break;
						case 0x06: reply.Done(DoneAttn, 0, 0); break;
						default:
							reply.Error(2812, "Only SQL batches and transaction requests are served.");
							reply.Done(DoneError, 0, 0);
							break;
					}
					Send(reply.ToArray());
				}
			}
			catch(IOException)
			{
			}
			catch(Exception e)
			{
				Console.Error.WriteLine(e);
			}
			finally
			{
				if(db != null)
				{
					db.Dispose();
				}
				client.Close();
			}
		}

		private string DatabaseFile(string name)
		{
			return Path.Combine(dataDir, name.Trim().ToLowerInvariant() + ".db");
		}

		// PRELOGIN answer: version 8.0.194, no encryption, no MARS.
		private void Prelogin(TokenWriter reply)
		{
			reply.Bytes(new byte[] {
				0x00, 0, 26, 0, 6,  0x01, 0, 32, 0, 1,  0x02, 0, 33, 0, 1,  0x03, 0, 34, 0, 0,  0x04, 0, 34, 0, 1,  0xFF,
				8, 0, 0, 194, 0, 0,  0x02,  0x00,  0x00 });
		}

		// LOGIN7: any login is accepted (Integrated Security included); only the database must exist.
		private void Login(byte[] m, TokenWriter reply)
		{
			uint version = BitConverter.ToUInt32(m, 4);
			string packetSize = BitConverter.ToUInt32(m, 8).ToString();
			string database = System.Text.Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, 68), 2 * BitConverter.ToUInt16(m, 70)).Trim();
			if(database.Length == 0)
			{
				database = "master";
			}
			string file = DatabaseFile(database);
			if(!File.Exists(file) && database.ToLowerInvariant() != "master")
			{
				reply.Error(911, "Cannot open database \"" + database + "\" requested by the login. The login failed.");
				reply.Done(DoneError, 0, 0);
				return;
			}
			db = Open(file, false);
			reply.EnvChange(1, database, "master");
			reply.EnvChange(7, new byte[] { 0x09, 0x04, 0xD0, 0x00, 0x34 }, new byte[0]);
			reply.EnvChange(4, packetSize, "4096");
			if(version < 0x72000000 || version > 0x74000004)
			{
				version = 0x74000004;
			}
			reply.LoginAck(version, "Microsoft SQL Server", new byte[] { 8, 0, 0, 194 });
			if((m[27] & 0x10) != 0)
			{
				reply.Byte(0xAE).Byte(0xFF); // no feature extensions acknowledged
			}
			reply.Done(0, 0, 0);
		}

		// A new database file is put in WAL mode, so that readers and one writer don't block each other.
		private static SqliteConnection Open(string file, bool create)
		{
			SqliteConnection connection = new SqliteConnection("Data Source=" + file);
			connection.Open();
			using(SqliteCommand command = new SqliteCommand(create ? "PRAGMA journal_mode=WAL" : "PRAGMA busy_timeout=60000", connection))
			{
				command.ExecuteNonQuery();
			}
			return connection;
		}

		// SQL batch: ALL_HEADERS, then the UTF-16 text. Each statement gets its result or DONE;
		// the first error ends the batch.
		private void Batch(byte[] m, TokenWriter reply)
		{
			int headers = BitConverter.ToInt32(m, 0);
			string text = System.Text.Encoding.Unicode.GetString(m, headers, m.Length - headers);
			var statements = SqlTranslator.Split(text);
			if(statements.Count == 0)
			{
				reply.Done(0, 0, 0);
			}
			for(int i = 0; i < statements.Count; i++)
			{
				ushort more = (ushort)(i < statements.Count - 1 ? DoneMore : 0);
				try
				{
					Execute(statements[i], reply, more);
				}
				catch(Exception e)
				{
					SqlError error = e as SqlError ?? SqlError.FromSqlite(e);
					reply.Error(error.Number, error.Message);
					reply.Done(DoneError, 0, 0);
					Console.Error.WriteLine("error " + error.Number + ": " + error.Message + "\n  in: " + statements[i]);
					break;
				}
			}
		}

		private void Execute(string statement, TokenWriter reply, ushort more)
		{
			string database;
			bool attach;
			// USE (as SqlConnection.ChangeDatabase sends it) moves this session to that database's file.
			System.Text.RegularExpressions.Match use = System.Text.RegularExpressions.Regex.Match(statement, @"^\s*use\s+\[?(\w+)\]?\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
			if(use.Success)
			{
				database = use.Groups[1].Value;
				if(!File.Exists(DatabaseFile(database)))
				{
					throw new SqlError(911, "Database '" + database + "' does not exist.");
				}
				db.Dispose();
				db = Open(DatabaseFile(database), false);
				reply.EnvChange(1, database, "");
				reply.Done(more, 0, 0);
				return;
			}
			if(SqlTranslator.IsCreateDatabase(statement, out database, out attach))
			{
				if(attach)
				{
					throw new SqlError(5105, "Device activation error. The physical file name for database '" + database + "' may be incorrect.");
				}
				if(!File.Exists(DatabaseFile(database)))
				{
					Open(DatabaseFile(database), true).Dispose();
				}
				reply.Done(more, 0, 0);
				return;
			}
			string sql = SqlTranslator.Translate(statement);
			if(sql == null)
			{
				reply.Done(more, 0, 0);
				return;
			}
			using(SqliteCommand command = new SqliteCommand(sql, db, transaction))
			{
				string verb = sql.TrimStart().Split(' ', '\t', '\r', '\n')[0].ToUpperInvariant();
				if(verb == "SELECT")
				{
					ResultSet.Read(command).Write(reply, more);
					return;
				}
				int rows = command.ExecuteNonQuery();
				switch(verb)
				{
					case "INSERT": reply.Done((ushort)(more | DoneCount), 0xC3, rows); break;
					case "DELETE": reply.Done((ushort)(more | DoneCount), 0xC4, rows); break;
					case "UPDATE": reply.Done((ushort)(more | DoneCount), 0xC5, rows); break;
					default: reply.Done(more, 0, 0); break;
				}
			}
		}

		// Transaction manager request: begin (5), commit (7), rollback (8), each answered by its ENVCHANGE.
		private void TransactionRequest(byte[] m, TokenWriter reply)
		{
			int headers = BitConverter.ToInt32(m, 0);
			ushort request = BitConverter.ToUInt16(m, headers);
			byte[] descriptor = BitConverter.GetBytes(transactionId);
			switch(request)
			{
				case 5:
					transaction = db.BeginTransaction();
					transactionId = Interlocked.Increment(ref transactionIds);
					reply.EnvChange(8, BitConverter.GetBytes(transactionId), new byte[0]);
					break;
				case 7:
				case 8:
					if(transaction != null)
					{
						if(request == 7)
						{
							transaction.Commit();
						}
						else
						{
							transaction.Rollback();
						}
						transaction = null;
					}
					reply.EnvChange((byte)(request == 7 ? 9 : 10), new byte[0], descriptor);
					break;
				default:
					reply.Error(2812, "Transaction request " + request + " is not served.");
					reply.Done(DoneError, 0, 0);
					return;
			}
			reply.Done(0, 0, 0);
		}

		private bool ReadMessage(out byte type, out byte[] message)
		{
			MemoryStream body = new MemoryStream();
			byte[] header = new byte[8];
			type = 0;
			message = null;
			while(true)
			{
				if(!ReadFully(header))
				{
					return false;
				}
				type = header[0];
				// A pooled connection taken again asks for a reset (status 0x08): as SQL Server
				// does, the transaction that its last user left open is rolled back.
				if((header[1] & 0x08) != 0 && transaction != null)
				{
					transaction.Rollback();
					transaction = null;
				}
				byte[] data = new byte[(header[2] << 8 | header[3]) - 8];
				if(!ReadFully(data))
				{
					return false;
				}
				body.Write(data, 0, data.Length);
				if((header[1] & 0x01) != 0)
				{
					message = body.ToArray();
					return true;
				}
			}
		}

		private bool ReadFully(byte[] buffer)
		{
			int done = 0;
			while(done < buffer.Length)
			{
				int n = stream.Read(buffer, done, buffer.Length - done);
				if(n <= 0)
				{
					return false;
				}
				done += n;
			}
			return true;
		}

		// Reply packets (type 4) of at most 4096 bytes, the last one marked end of message.
		private void Send(byte[] data)
		{
			const int room = 4096 - 8;
			byte packetId = 1;
			int offset = 0;
			do
			{
				int length = Math.Min(room, data.Length - offset);
				bool last = offset + length == data.Length;
				byte[] packet = new byte[length + 8];
				packet[0] = 0x04;
				packet[1] = (byte)(last ? 1 : 0);
				packet[2] = (byte)((length + 8) >> 8);
				packet[3] = (byte)(length + 8);
				packet[6] = packetId++;
				Array.Copy(data, offset, packet, 8, length);
				stream.Write(packet, 0, packet.Length);
				offset += length;
			}
			while(offset < data.Length);
		}
	}
}
