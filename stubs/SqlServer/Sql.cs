// Stand-in for SQL Server / MSDE: the T-SQL that the program sends, rewritten for SQLite, the
// T-SQL functions it calls, and SQL Server's error numbers and texts for SQLite's errors.
using System;
using System.Collections.Generic;
using System.Text;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace SqlServerStandIn
{
	/// <summary>An error reported to the client with a SQL Server error number.</summary>
	public class SqlError : Exception
	{
		public int Number;

		public SqlError(int number, string message) : base(message)
		{
			Number = number;
		}

		public static SqlError FromSqlite(Exception e)
		{
			Match m = Regex.Match(e.Message, @"UNIQUE constraint failed: (\w+)\.");
			if(m.Success)
			{
				string table = m.Groups[1].Value.ToUpperInvariant();
				return new SqlError(2627, "Violation of PRIMARY KEY constraint 'PK_" + table + "'. Cannot insert duplicate key in object '" + table + "'.");
			}
			m = Regex.Match(e.Message, @"NOT NULL constraint failed: (\w+)\.(\w+)");
			if(m.Success)
			{
				return new SqlError(515, "Cannot insert the value NULL into column '" + m.Groups[2].Value + "', table '" + m.Groups[1].Value + "'; column does not allow nulls. INSERT fails.");
			}
			m = Regex.Match(e.Message, @"no such table: (?:temp\.)?(\S+)");
			if(m.Success)
			{
				return new SqlError(208, "Invalid object name '" + m.Groups[1].Value + "'.");
			}
			return new SqlError(50000, e.Message.Replace("\r", "").Replace("\n", " "));
		}
	}

	/// <summary>Splits a batch into statements and rewrites each one for SQLite.</summary>
	public static class SqlTranslator
	{
		private const RegexOptions Options = RegexOptions.IgnoreCase | RegexOptions.Singleline;

		/// <summary>Statements are separated by ';' outside string literals.</summary>
		public static List<string> Split(string batch)
		{
			List<string> statements = new List<string>();
			bool quoted = false;
			int start = 0;
			for(int i = 0; i <= batch.Length; i++)
			{
				if(i < batch.Length && batch[i] == '\'')
				{
					quoted = !quoted;
				}
				else if(i == batch.Length || (batch[i] == ';' && !quoted))
				{
					string statement = batch.Substring(start, i - start).Trim();
					if(statement.Length > 0)
					{
						statements.Add(statement);
					}
					start = i + 1;
				}
			}
			return statements;
		}

		public static bool IsCreateDatabase(string statement, out string database, out bool attach)
		{
			Match m = Regex.Match(statement, @"^CREATE\s+DATABASE\s+(\w+)", Options);
			database = m.Groups[1].Value;
			attach = m.Success && Regex.IsMatch(statement, @"\bFOR\s+ATTACH\s*$", Options);
			return m.Success;
		}

		/// <summary>
		/// The SQLite form of one T-SQL statement, or null for a statement with nothing to do here
		/// (database options and system procedures).
		/// </summary>
		public static string Translate(string statement)
		{
			// String literals are set aside, so that the rewrites below see only the SQL around them.
			List<string> literals = new List<string>();
			string s = Regex.Replace(statement, "'(?:[^']|'')*'", delegate(Match m)
			{
				literals.Add(m.Value);
				return "\u0001" + (literals.Count - 1) + "\u0002";
			});

			if(Regex.IsMatch(s, @"^(ALTER\s+DATABASE\b|EXEC(UTE)?\s+sp_|RECONFIGURE\b|UPDATE\s+STATISTICS\b)", Options))
			{
				return null;
			}
			// Catalog tables: names of tables and views, and of indexes, compared case-insensitively.
			s = Regex.Replace(s, @"\bSYSOBJECTS\b", "(SELECT name COLLATE NOCASE AS NAME FROM sqlite_master WHERE type IN ('table', 'view'))", Options);
			s = Regex.Replace(s, @"\bSYSINDEXES\b", "(SELECT name COLLATE NOCASE AS NAME FROM sqlite_master WHERE type = 'index')", Options);

			// DDL: primary keys as unique indexes, no clustering, T-SQL column types.
			s = Regex.Replace(s, @"^ALTER\s+TABLE\s+(\w+)\s+(WITH\s+NOCHECK\s+)?ADD\s+CONSTRAINT\s+(\w+)\s+PRIMARY\s+KEY\s+(NON)?CLUSTERED\s*", "CREATE UNIQUE INDEX $3 ON $1 ", Options);
			s = Regex.Replace(s, @"^ALTER\s+TABLE\s+\w+\s+DROP\s+CONSTRAINT\s+(\w+)", "DROP INDEX $1", Options);
			s = Regex.Replace(s, @"\b(NON)?CLUSTERED\s+INDEX\b", "INDEX", Options);
			s = Regex.Replace(s, @"^DROP\s+INDEX\s+\w+\.(\w+)", "DROP INDEX $1", Options);
			s = Regex.Replace(s, @"^TRUNCATE\s+TABLE\b", "DELETE FROM", Options);
			if(Regex.IsMatch(s, @"^(CREATE|ALTER)\s+TABLE\b", Options))
			{
				s = Regex.Replace(s, @"\bint\s+IDENTITY\s*\(\s*1\s*,\s*1\s*\)", "INTEGER PRIMARY KEY AUTOINCREMENT", Options);
				// varchar compares and sorts case-insensitively, as under SQL Server's default collation.
				s = Regex.Replace(s, @"\bvarchar\s*\(\s*\d+\s*\)", "$0 COLLATE NOCASE", Options);
			}

			// Queries: TOP n, SELECT ... INTO #temp, #temp, SCOPE_IDENTITY.
			s = Regex.Replace(s, @"^SELECT\s+TOP\s+(\d+)\s+(.*)$", "SELECT $2 LIMIT $1", Options);
			s = Regex.Replace(s, @"^SELECT\s+(.*?)\s+INTO\s+#(\w+)(.*)$", "CREATE TEMP TABLE $2 AS SELECT $1$3", Options);
			s = Regex.Replace(s, @"#(\w+)", "temp.$1");
			s = Regex.Replace(s, @"\bSCOPE_IDENTITY\s*\(\s*\)", "last_insert_rowid()", Options);

			// '+' next to a string literal joins strings.
			s = Regex.Replace(s, "\u0002\\s*\\+", "\u0002 ||");
			s = Regex.Replace(s, "\\+(\\s*\u0001)", "||$1");

			// An ORDER BY over CASE ... END sorts case-insensitively too.
			Match orderBy = Regex.Match(s, @"\bORDER\s+BY\b", Options);
			if(orderBy.Success)
			{
				s = s.Substring(0, orderBy.Index) + Regex.Replace(s.Substring(orderBy.Index), @"\bEND\b", "END COLLATE NOCASE", Options);
			}

			// Literals back in place; a date compared as 'MM/dd/yyyy' becomes 'yyyy-MM-dd', the form
			// in which dates are stored.
			return Regex.Replace(s, "([<>=]\\s*)?\u0001(\\d+)\u0002", delegate(Match m)
			{
				string literal = literals[int.Parse(m.Groups[2].Value)];
				Match date = Regex.Match(literal, @"^'(\d\d)/(\d\d)/(\d{4})'$");
				if(m.Groups[1].Success && date.Success)
				{
					literal = "'" + date.Groups[3].Value + "-" + date.Groups[1].Value + "-" + date.Groups[2].Value + "'";
				}
				return m.Groups[1].Value + literal;
			});
		}
	}

	/// <summary>The T-SQL functions that the program calls and SQLite lacks.</summary>
	public static class SqlFunctions
	{
		public static void Register()
		{
			foreach(Type type in typeof(SqlFunctions).GetNestedTypes())
			{
				SqliteFunction.RegisterFunction(type);
			}
		}

		private static string Text(object value)
		{
			return value is DBNull ? null : Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture);
		}

		/// <summary>A 32-bit hash of the value, the same for values that differ only in case.</summary>
		[SqliteFunction(Name = "CHECKSUM", Arguments = 1, FuncType = FunctionType.Scalar)]
		public class Checksum : SqliteFunction
		{
			public override object Invoke(object[] args)
			{
				string text = Text(args[0]);
				if(text == null)
				{
					return DBNull.Value;
				}
				uint hash = 2166136261;
				foreach(char c in text.ToUpperInvariant())
				{
					hash = (hash ^ c) * 16777619;
				}
				return unchecked((int)hash);
			}
		}

		/// <summary>XOR of the values; NULL over no rows.</summary>
		[SqliteFunction(Name = "CHECKSUM_AGG", Arguments = 1, FuncType = FunctionType.Aggregate)]
		public class ChecksumAgg : SqliteFunction
		{
			public override void Step(object[] args, int stepNumber, ref object contextData)
			{
				if(!(args[0] is DBNull))
				{
					contextData = (contextData == null ? 0 : (int)contextData) ^ unchecked((int)Convert.ToInt64(args[0]));
				}
			}

			public override object Final(object contextData)
			{
				return contextData ?? DBNull.Value;
			}
		}

		/// <summary>Length without trailing blanks.</summary>
		[SqliteFunction(Name = "LEN", Arguments = 1, FuncType = FunctionType.Scalar)]
		public class Len : SqliteFunction
		{
			public override object Invoke(object[] args)
			{
				string text = Text(args[0]);
				return text == null ? (object)DBNull.Value : text.TrimEnd(' ').Length;
			}
		}

		/// <summary>1-based position of the first argument in the second, ignoring case; 0 if absent.</summary>
		[SqliteFunction(Name = "CHARINDEX", Arguments = 2, FuncType = FunctionType.Scalar)]
		public class CharIndex : SqliteFunction
		{
			public override object Invoke(object[] args)
			{
				string find = Text(args[0]), text = Text(args[1]);
				if(find == null || text == null)
				{
					return DBNull.Value;
				}
				return text.IndexOf(find, StringComparison.OrdinalIgnoreCase) + 1;
			}
		}

		/// <summary>Code of the first character.</summary>
		[SqliteFunction(Name = "ASCII", Arguments = 1, FuncType = FunctionType.Scalar)]
		public class Ascii : SqliteFunction
		{
			public override object Invoke(object[] args)
			{
				string text = Text(args[0]);
				return string.IsNullOrEmpty(text) ? (object)DBNull.Value : (int)text[0];
			}
		}

		[SqliteFunction(Name = "NEWID", Arguments = 0, FuncType = FunctionType.Scalar)]
		public class NewId : SqliteFunction
		{
			public override object Invoke(object[] args)
			{
				return Guid.NewGuid().ToString().ToUpperInvariant();
			}
		}

		/// <summary>Now, in the text form that SQLite's date columns hold here.</summary>
		[SqliteFunction(Name = "GETDATE", Arguments = 0, FuncType = FunctionType.Scalar)]
		public class GetDate : SqliteFunction
		{
			public override object Invoke(object[] args)
			{
				return DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture);
			}
		}
	}
}
