// Stand-in for SQL Server / MSDE: the TDS tokens of its replies (ENVCHANGE, LOGINACK, ERROR,
// COLMETADATA, ROW, DONE) and the result sets read from SQLite in the types SqlClient expects.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using Mono.Data.Sqlite;

namespace SqlServerStandIn
{
	/// <summary>Builds the token stream of one reply.</summary>
	public class TokenWriter
	{
		private static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
		private MemoryStream buffer = new MemoryStream();

		public byte[] ToArray()
		{
			return buffer.ToArray();
		}

		public TokenWriter Byte(int value)
		{
			buffer.WriteByte((byte)value);
			return this;
		}

		public TokenWriter Bytes(byte[] value)
		{
			buffer.Write(value, 0, value.Length);
			return this;
		}

		public TokenWriter UShort(int value)
		{
			return Bytes(BitConverter.GetBytes((ushort)value));
		}

		public TokenWriter Int(int value)
		{
			return Bytes(BitConverter.GetBytes(value));
		}

		/// <summary>A string with a one-byte length in characters.</summary>
		public TokenWriter BVarChar(string value)
		{
			return Byte(value.Length).Bytes(Encoding.Unicode.GetBytes(value));
		}

		public void EnvChange(byte type, string newValue, string oldValue)
		{
			byte[] values = new TokenWriter().BVarChar(newValue).BVarChar(oldValue).ToArray();
			Byte(0xE3).UShort(values.Length + 1).Byte(type).Bytes(values);
		}

		public void EnvChange(byte type, byte[] newValue, byte[] oldValue)
		{
			Byte(0xE3).UShort(newValue.Length + oldValue.Length + 3).Byte(type)
				.Byte(newValue.Length).Bytes(newValue).Byte(oldValue.Length).Bytes(oldValue);
		}

		public void LoginAck(uint tdsVersion, string program, byte[] version)
		{
			Byte(0xAD).UShort(1 + 4 + 1 + 2 * program.Length + 4).Byte(1);
			Byte((int)(tdsVersion >> 24)).Byte((int)(tdsVersion >> 16)).Byte((int)(tdsVersion >> 8)).Byte((int)tdsVersion);
			BVarChar(program).Bytes(version);
		}

		public void Error(int number, string message)
		{
			byte[] body = new TokenWriter().Int(number).Byte(1).Byte(16)
				.UShort(message.Length).Bytes(Encoding.Unicode.GetBytes(message))
				.BVarChar("SQLSTANDIN").BVarChar("").Int(1).ToArray();
			Byte(0xAA).UShort(body.Length).Bytes(body);
		}

		public void Done(ushort status, ushort command, long rows)
		{
			Byte(0xFD).UShort(status).UShort(command).Bytes(BitConverter.GetBytes(rows));
		}

		public void ColumnType(Type type)
		{
			if(type == typeof(int))
			{
				Byte(0x26).Byte(4);
			}
			else if(type == typeof(decimal))
			{
				Byte(0x6C).Byte(17).Byte(18).Byte(5);
			}
			else if(type == typeof(DateTime))
			{
				Byte(0x6F).Byte(8);
			}
			else if(type == typeof(double))
			{
				Byte(0x6D).Byte(8);
			}
			else
			{
				Byte(0xE7).UShort(8000).Bytes(Collation);
			}
		}

		public void Value(Type type, object value)
		{
			if(value == null || value is DBNull)
			{
				if(type == typeof(string))
				{
					UShort(0xFFFF);
				}
				else
				{
					Byte(0);
				}
			}
			else if(type == typeof(int))
			{
				Byte(4).Int(unchecked((int)Convert.ToInt64(value)));
			}
			else if(type == typeof(decimal))
			{
				decimal scaled = decimal.Round(Convert.ToDecimal(value) * 100000m);
				int[] bits = decimal.GetBits(Math.Abs(scaled));
				Byte(17).Byte(scaled < 0 ? 0 : 1).Int(bits[0]).Int(bits[1]).Int(bits[2]).Int(0);
			}
			else if(type == typeof(DateTime))
			{
				DateTime time = Convert.ToDateTime(value);
				int days = (time.Date - new DateTime(1900, 1, 1)).Days;
				Byte(8).Int(days).Int((int)Math.Round(time.TimeOfDay.TotalMilliseconds * 0.3));
			}
			else if(type == typeof(double))
			{
				Byte(8).Bytes(BitConverter.GetBytes(Convert.ToDouble(value)));
			}
			else
			{
				byte[] text = Encoding.Unicode.GetBytes(Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture));
				UShort(text.Length).Bytes(text);
			}
		}
	}

	/// <summary>
	/// The rows of one SELECT, read to the end before they are sent, with a SQL Server type per
	/// column: every integer as int, dates as datetime, OBJSIZE as numeric(18,5), text as nvarchar.
	/// </summary>
	public class ResultSet
	{
		private string[] names;
		private Type[] types;
		private List<object[]> rows = new List<object[]>();

		public static ResultSet Read(SqliteCommand command)
		{
			ResultSet result = new ResultSet();
			using(SqliteDataReader reader = command.ExecuteReader())
			{
				int count = reader.FieldCount;
				result.names = new string[count];
				result.types = new Type[count];
				while(reader.Read())
				{
					object[] row = new object[count];
					reader.GetValues(row);
					result.rows.Add(row);
				}
				for(int i = 0; i < count; i++)
				{
					result.names[i] = reader.GetName(i);
					result.types[i] = result.ColumnType(i, reader.GetFieldType(i));
				}
			}
			return result;
		}

		private Type ColumnType(int column, Type declared)
		{
			switch(names[column].ToUpperInvariant())
			{
				case "OBJMODIFIED":
				case "LASTMODIFIED":
					return typeof(DateTime);
				case "OBJSIZE":
					return typeof(decimal);
			}
			Type type = null;
			foreach(object[] row in rows)
			{
				if(row[column] is DBNull)
				{
					continue;
				}
				Type valueType = Kind(row[column].GetType());
				if(type != null && type != valueType)
				{
					return typeof(string);
				}
				type = valueType;
			}
			return type ?? Kind(declared);
		}

		private static Type Kind(Type type)
		{
			if(type == typeof(long) || type == typeof(int) || type == typeof(short) || type == typeof(byte) || type == typeof(bool))
			{
				return typeof(int);
			}
			if(type == typeof(decimal) || type == typeof(DateTime) || type == typeof(double))
			{
				return type;
			}
			if(type == typeof(float))
			{
				return typeof(double);
			}
			return typeof(string);
		}

		public void Write(TokenWriter reply, ushort more)
		{
			reply.Byte(0x81).UShort(names.Length);
			for(int i = 0; i < names.Length; i++)
			{
				reply.Int(0).UShort(0x0001);
				reply.ColumnType(types[i]);
				string name = names[i].Length > 128 ? "" : names[i];
				reply.BVarChar(name);
			}
			foreach(object[] row in rows)
			{
				reply.Byte(0xD1);
				for(int i = 0; i < names.Length; i++)
				{
					reply.Value(types[i], row[i]);
				}
			}
			reply.Done((ushort)(more | 0x10), 0xC1, rows.Count);
		}
	}
}
