// Stand-in for the Jet database engine: a Jet file is a SQLite file of the same name; saved queries are kept
// in it (table MSysQueries); the statements the code runs are translated by JetSql and run by Mono.Data.Sqlite.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace System.Data.OleDb
{
	internal static class JetEngine
	{
		public const int TableNotFound = -2147217865;     // 0x80040E37
		public const int ErrorsInCommand = -2147217900;   // 0x80040E14
		public const int NoValueGiven = -2147217904;      // 0x80040E10
		public const int Failed = -2147467259;            // 0x80004005

		private const string SavedQueries = "MSysQueries";
		private static readonly Dictionary<string, List<string>> bareParameters = new Dictionary<string, List<string>>();

		/// <summary>The file named by Data Source=, with the quotes and backslashes Jet takes.</summary>
		public static string DataSource(string connectionString)
		{
			foreach (string part in (connectionString ?? "").Split(';'))
			{
				int eq = part.IndexOf('=');
				if (eq < 0 || !string.Equals(part.Substring(0, eq).Trim(), "Data Source", StringComparison.OrdinalIgnoreCase))
					continue;
				return part.Substring(eq + 1).Trim().Trim('\'', '"');
			}
			return "";
		}

		public static string FilePath(string dataSource)
		{
			return Path.DirectorySeparatorChar == '/' ? dataSource.Replace('\\', '/') : dataSource;
		}

		public static SqliteConnection Open(string dataSource, bool create)
		{
			string path = FilePath(dataSource);
			if (!create && !File.Exists(path))
				throw new OleDbException("Could not find file '" + dataSource + "'.", Failed);
			if (create && File.Exists(path))
				throw new OleDbException("Database already exists.", Failed);
			var connection = new SqliteConnection("Data Source=" + path);
			try
			{
				connection.Open();
				Run(connection, "PRAGMA busy_timeout=10000; PRAGMA foreign_keys=ON; PRAGMA synchronous=NORMAL");
				// Write-ahead logging (kept in the file) lets one connection read while another writes, as Jet's do
				if (create) Run(connection, "PRAGMA journal_mode=WAL");
			}
			catch (SqliteException e)
			{
				connection.Dispose();
				throw Error(e);
			}
			return connection;
		}

		public static void Run(SqliteConnection connection, string sql)
		{
			using (var command = connection.CreateCommand())
			{
				command.CommandText = sql;
				command.ExecuteNonQuery();
			}
		}

		public static OleDbException Error(SqliteException e)
		{
			string message = e.Message;
			// Only a missing table gets its own code. Every other SQLite failure, a duplicate key
			// included, reports ErrorsInCommand, whereas Jet reports a key violation as Failed.
			int code = message.IndexOf("no such table", StringComparison.OrdinalIgnoreCase) >= 0 ? TableNotFound : ErrorsInCommand;
			return new OleDbException(message, code, e);
		}

		public static string SavedQuery(SqliteConnection connection, string name)
		{
			if (!TableExists(connection, SavedQueries)) return null;
			using (var command = connection.CreateCommand())
			{
				command.CommandText = "SELECT Sql FROM " + SavedQueries + " WHERE Name = @name COLLATE NOCASE";
				command.Parameters.Add(new SqliteParameter("@name", name));
				return command.ExecuteScalar() as string;
			}
		}

		/// <summary>Saved queries by name: row-returning ones without parameters are Jet's views.</summary>
		public static List<KeyValuePair<string, string>> SavedQueryList(SqliteConnection connection)
		{
			var list = new List<KeyValuePair<string, string>>();
			if (!TableExists(connection, SavedQueries)) return list;
			using (var command = connection.CreateCommand())
			{
				command.CommandText = "SELECT Name, Sql FROM " + SavedQueries + " ORDER BY Name";
				using (var reader = command.ExecuteReader())
					while (reader.Read())
						list.Add(new KeyValuePair<string, string>(reader.GetString(0), reader.GetString(1)));
			}
			return list;
		}

		public static bool IsView(SqliteConnection connection, string sql)
		{
			JetStatement statement = JetSql.Translate(sql, new string[0]);
			if (!statement.Sql.StartsWith("SELECT", StringComparison.OrdinalIgnoreCase) || statement.IntoTable != null || statement.Parameters.Count > 0)
				return false;
			try
			{
				Run(connection, "EXPLAIN " + statement.Sql);
				return true;
			}
			catch (SqliteException)
			{
				return false;
			}
		}

		public static void SaveQuery(SqliteConnection connection, string name, string sql)
		{
			Run(connection, "CREATE TABLE IF NOT EXISTS " + SavedQueries + " (Name TEXT PRIMARY KEY COLLATE NOCASE, Sql TEXT)");
			using (var command = connection.CreateCommand())
			{
				command.CommandText = "INSERT OR REPLACE INTO " + SavedQueries + " (Name, Sql) VALUES (@name, @sql)";
				command.Parameters.Add(new SqliteParameter("@name", name));
				command.Parameters.Add(new SqliteParameter("@sql", sql));
				command.ExecuteNonQuery();
			}
		}

		public static bool DropQuery(SqliteConnection connection, string name)
		{
			if (!TableExists(connection, SavedQueries)) return false;
			using (var command = connection.CreateCommand())
			{
				command.CommandText = "DELETE FROM " + SavedQueries + " WHERE Name = @name COLLATE NOCASE";
				command.Parameters.Add(new SqliteParameter("@name", name));
				return command.ExecuteNonQuery() > 0;
			}
		}

		public static bool TableExists(SqliteConnection connection, string table)
		{
			using (var command = connection.CreateCommand())
			{
				command.CommandText = "SELECT count(*) FROM sqlite_master WHERE type = 'table' AND name = @name COLLATE NOCASE";
				command.Parameters.Add(new SqliteParameter("@name", table));
				return Convert.ToInt64(command.ExecuteScalar()) > 0;
			}
		}

		/// <summary>The user tables, as Jet lists them: no system tables, in name order.</summary>
		public static List<string> TableNames(SqliteConnection connection)
		{
			var names = new List<string>();
			using (var command = connection.CreateCommand())
			{
				command.CommandText = "SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%' AND name NOT LIKE 'MSys%' ORDER BY name";
				using (var reader = command.ExecuteReader())
					while (reader.Read()) names.Add(reader.GetString(0));
			}
			return names;
		}

		/// <summary>
		/// Builds the SQLite command for a Jet statement. A name Jet would take as a parameter shows as an
		/// unknown column the first time; it is remembered for this file and the statement built again.
		/// </summary>
		public static T Execute<T>(OleDbCommand jetCommand, Func<SqliteCommand, T> run)
		{
			OleDbConnection connection = jetCommand.Connection;
			if (connection == null || connection.State != ConnectionState.Open)
				throw new InvalidOperationException("ExecuteReader requires an open and available Connection. The connection's current state is closed.");
			SqliteConnection sqlite = connection.Inner;
			string text = (jetCommand.CommandText ?? "").Trim();
			string sql = text;
			bool bareName = Regex.IsMatch(text, @"^[A-Za-z_][\w.]*$");
			if (jetCommand.CommandType == CommandType.StoredProcedure || bareName)
			{
				sql = SavedQuery(sqlite, text);
				if (sql == null)
				{
					if (jetCommand.CommandType == CommandType.StoredProcedure)
						throw new OleDbException("The Microsoft Jet database engine cannot find the input table or query '" + text + "'.", TableNotFound);
					sql = "SELECT * FROM " + JetSql.Quote(text);
				}
			}
			Match drop = Regex.Match(sql, @"^DROP\s+TABLE\s+\[?([^\]]*?)\]?\s*;?$", RegexOptions.IgnoreCase);
			if (drop.Success && !TableExists(sqlite, drop.Groups[1].Value) && DropQuery(sqlite, drop.Groups[1].Value))
				return run(Command(jetCommand, new JetStatement(), "SELECT 0 WHERE 0"));
			string key = connection.DataSource + "\n" + sql;
			List<string> names;
			lock (bareParameters)
				if (!bareParameters.TryGetValue(key, out names))
					names = new List<string>();
			for (int attempt = 0; ; attempt++)
			{
				JetStatement statement = JetSql.Translate(sql, names);
				if (statement.IntoTable != null)
					return run(SelectInto(jetCommand, statement));
				try
				{
					return run(Command(jetCommand, statement, statement.Sql));
				}
				catch (SqliteException e)
				{
					Match unknown = Regex.Match(e.Message, @"no such column: ([^\s.]+)\s*$");
					if (!unknown.Success || attempt > 100)
						throw Error(e);
					names = new List<string>(names) { unknown.Groups[1].Value };
					lock (bareParameters)
						bareParameters[key] = names;
				}
			}
		}

		private static SqliteCommand Command(OleDbCommand jetCommand, JetStatement statement, string sql)
		{
			SqliteCommand command = jetCommand.Connection.Inner.CreateCommand();
			command.CommandText = sql;
			if (jetCommand.Connection.CurrentTransaction != null)
			{
				// As the provider does, a command outside the connection's pending transaction is refused.
				if (jetCommand.Transaction == null)
					throw new InvalidOperationException("Execute requires the command to have a transaction when the connection assigned to the command is in a pending local transaction.");
				command.Transaction = jetCommand.Connection.CurrentTransaction.Inner;
			}
			OleDbParameterCollection values = jetCommand.Parameters;
			if (values.Count < statement.Parameters.Count)
				throw new OleDbException("No value given for one or more required parameters.", NoValueGiven);
			for (int i = 0; i < statement.Parameters.Count; i++)
				command.Parameters.Add(new SqliteParameter("@" + JetSql.ParameterName(statement.Parameters[i]), JetSql.StoredValue(values[i].Value)));
			return command;
		}

		/// <summary>
		/// SELECT ... INTO t makes t with the columns (and declared types) of the SELECT, then fills it.
		/// </summary>
		private static SqliteCommand SelectInto(OleDbCommand jetCommand, JetStatement statement)
		{
			var columns = new List<string>();
			try
			{
				using (SqliteCommand select = Command(jetCommand, statement, statement.Sql))
				using (SqliteDataReader reader = select.ExecuteReader(CommandBehavior.SchemaOnly))
					for (int i = 0; i < reader.FieldCount; i++)
						columns.Add(JetSql.Quote(reader.GetName(i)) + " " + reader.GetDataTypeName(i));
				string table = JetSql.Quote(statement.IntoTable);
				using (SqliteCommand create = Command(jetCommand, statement, "CREATE TABLE " + table + " (" + string.Join(", ", columns.ToArray()) + ")"))
					create.ExecuteNonQuery();
				return Command(jetCommand, statement, "INSERT INTO " + table + " " + statement.Sql);
			}
			catch (SqliteException e)
			{
				throw Error(e);
			}
		}

		public static object Value(object value, string declaredType)
		{
			if (value is long && (string.IsNullOrEmpty(declaredType) || declaredType == "INTEGER") && (long)value >= int.MinValue && (long)value <= int.MaxValue)
				return (int)(long)value;
			return value;
		}
	}
}
