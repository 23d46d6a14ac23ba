// Stand-in for ADOX (Microsoft ADO Ext. for DDL and Security) on the Jet stand-in: a catalog of the SQLite file's
// tables, columns, keys and indexes, and of its saved queries (views and procedures); only what the own code calls.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.OleDb;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace ADOX
{
	public enum DataTypeEnum
	{
		adSmallInt = 2, adInteger = 3, adSingle = 4, adDouble = 5, adCurrency = 6, adDate = 7, adBoolean = 11,
		adUnsignedSmallInt = 18, adUnsignedInt = 19, adBigInt = 20, adUnsignedBigInt = 21, adChar = 129,
		adDBTime = 134, adVarWChar = 202, adLongVarWChar = 203
	}

	public enum KeyTypeEnum { adKeyPrimary = 1, adKeyForeign = 2 }

	public enum RuleEnum { adRINone = 0, adRICascade = 1 }

	public class Catalog
	{
		private ADODB.Connection connection;
		private List<Procedure> queries;
		internal readonly List<Table> PendingTables = new List<Table>();

		public object ActiveConnection
		{
			get { return connection; }
			// Only a Connection object is taken here; ADOX also accepts a connection string as the
			// active connection, and a string fails this cast.
			set { connection = (ADODB.Connection)value; queries = null; PendingTables.Clear(); }
		}

		internal SqliteConnection Sqlite
		{
			get
			{
				if (connection == null || connection.Inner == null)
					throw new InvalidOperationException("Operation is not allowed when the object is closed.");
				return connection.Inner;
			}
		}

		/// <summary>Makes a new, empty database file and connects the catalog to it.</summary>
		public object Create(string ConnectString)
		{
			var created = new ADODB.Connection();
			created.Inner = JetEngine.Open(JetEngine.DataSource(ConnectString), true);
			ActiveConnection = created;
			return created;
		}

		public Tables Tables { get { return new Tables(this); } }
		public Views Views { get { return new Views(Queries.Where(q => q.IsView)); } }
		public Procedures Procedures { get { return new Procedures(this, Queries.Where(q => !q.IsView)); } }

		internal List<Procedure> Queries
		{
			get
			{
				if (queries == null)
				{
					queries = new List<Procedure>();
					foreach (KeyValuePair<string, string> q in JetEngine.SavedQueryList(Sqlite))
						queries.Add(new Procedure(this, q.Key, JetEngine.IsView(Sqlite, q.Value)));
				}
				return queries;
			}
		}

		internal void Run(string sql)
		{
			try
			{
				JetEngine.Run(Sqlite, sql);
			}
			catch (SqliteException e)
			{
				throw JetEngine.Error(e);
			}
		}
	}

	public class CatalogClass : Catalog { }

	public class Tables : IEnumerable
	{
		private readonly Catalog catalog;
		private readonly List<Table> items = new List<Table>();

		internal Tables(Catalog catalog)
		{
			this.catalog = catalog;
			foreach (string name in JetEngine.TableNames(catalog.Sqlite))
				items.Add(new Table { Name = name, Catalog = catalog, Exists = true });
			items.AddRange(catalog.PendingTables);
		}

		public Table this[object item]
		{
			get
			{
				if (item is int) return items[(int)item];
				Table table = items.Find(t => string.Equals(t.Name, (string)item, StringComparison.OrdinalIgnoreCase));
				if (table == null)
					throw new ArgumentException("Item cannot be found in the collection corresponding to the requested name or ordinal.");
				return table;
			}
		}

		/// <summary>A table is written to the file with its first column (SQLite keeps no empty table).</summary>
		public void Append(object Item)
		{
			// ADOX lets columns be appended to a new table before the table itself is appended. In
			// this stub the table must be appended first, because Columns.Append writes to the
			// file at once through the catalog that is set here.
			var table = (Table)Item;
			if (this.items.Exists(t => string.Equals(t.Name, table.Name, StringComparison.OrdinalIgnoreCase)))
				throw new ArgumentException("Table '" + table.Name + "' already exists.");
			table.Catalog = catalog;
			catalog.PendingTables.Add(table);
			items.Add(table);
		}

		public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
	}

	public class Table
	{
		private Columns columns;
		private Keys keys;
		internal Catalog Catalog;
		internal bool Exists;

		public string Name { get; set; }

		public Columns Columns
		{
			get
			{
				if (columns == null) Load();
				return columns;
			}
		}

		public Keys Keys
		{
			get
			{
				if (keys == null) Load();
				return keys;
			}
		}

		public Indexes Indexes { get { return new Indexes(this); } }

		private void Load()
		{
			columns = new Columns(this);
			keys = new Keys(this);
			if (!Exists) return;
			SqliteConnection sqlite = Catalog.Sqlite;
			string sql = "";
			using (var command = sqlite.CreateCommand())
			{
				command.CommandText = "SELECT sql FROM sqlite_master WHERE type = 'table' AND name = @name";
				command.Parameters.Add(new SqliteParameter("@name", Name));
				sql = command.ExecuteScalar() as string ?? "";
			}
			var primary = new SortedList<int, string>();
			foreach (object[] row in Pragma(sqlite, "table_info"))
			{
				var column = new Column { Name = (string)row[1], Default = row[4] as string };
				column.Type = Column.TypeOf(row[2] as string, out column.definedSize);
				column.Properties["Nullable"].Value = Convert.ToInt64(row[3]) == 0;
				column.Properties["Autoincrement"].Value = (row[2] as string) == "INTEGER" && Convert.ToInt64(row[5]) > 0;
				columns.Items.Add(column);
				if (Convert.ToInt64(row[5]) > 0) primary.Add((int)Convert.ToInt64(row[5]), column.Name);
			}
			if (primary.Count > 0)
			{
				Match name = Regex.Match(sql, @"CONSTRAINT `([^`]+)` PRIMARY KEY");
				var key = new Key { Name = name.Success ? name.Groups[1].Value : "PrimaryKey", Type = KeyTypeEnum.adKeyPrimary };
				foreach (string c in primary.Values) key.Columns.Append(c);
				keys.Items.Add(key);
			}
			var foreign = new SortedDictionary<long, Key>();
			foreach (object[] row in Pragma(sqlite, "foreign_key_list"))
			{
				long id = Convert.ToInt64(row[0]);
				Key key;
				if (!foreign.TryGetValue(id, out key))
				{
					string related = (string)row[2];
					Match name = Regex.Match(sql, @"CONSTRAINT `([^`]+)` FOREIGN KEY \(`" + Regex.Escape((string)row[3]) + "`\\) REFERENCES `" + Regex.Escape(related) + "`");
					key = new Key { Name = name.Success ? name.Groups[1].Value : related + Name, Type = KeyTypeEnum.adKeyForeign, RelatedTable = related };
					key.DeleteRule = (string)row[6] == "CASCADE" ? RuleEnum.adRICascade : RuleEnum.adRINone;
					key.UpdateRule = (string)row[5] == "CASCADE" ? RuleEnum.adRICascade : RuleEnum.adRINone;
					foreign.Add(id, key);
				}
				key.Columns.Append((string)row[3]);
				key.Columns[(string)row[3]].RelatedColumn = (string)row[4];
			}
			keys.Items.AddRange(foreign.Values.Reverse());
		}

		private List<object[]> Pragma(SqliteConnection sqlite, string pragma)
		{
			var rows = new List<object[]>();
			using (var command = sqlite.CreateCommand())
			{
				command.CommandText = "PRAGMA " + pragma + "(" + JetSql.Quote(Name) + ")";
				using (var reader = command.ExecuteReader())
					while (reader.Read())
					{
						var row = new object[reader.FieldCount];
						reader.GetValues(row);
						rows.Add(row);
					}
			}
			return rows;
		}

		/// <summary>
		/// Writes the table as it now stands. A nullable column is added in place; anything else (a first
		/// column, a required column, a key) makes the table anew and copies its rows over.
		/// </summary>
		internal void Write(Column added)
		{
			string table = JetSql.Quote(Name);
			if (Exists && added != null && !added.NotNull && !added.AutoIncrement)
			{
				Catalog.Run("ALTER TABLE " + table + " ADD COLUMN " + added.Definition());
				return;
			}
			var definition = new List<string>();
			foreach (Column c in Columns.Items) definition.Add(c.Definition());
			// an auto-numbered column is the table's key itself (SQLite's INTEGER PRIMARY KEY)
			foreach (Key k in Keys.Items) if (k.Type != KeyTypeEnum.adKeyPrimary || !Columns.Items.Any(c => c.AutoIncrement)) definition.Add(k.Definition());
			string create = " (" + string.Join(", ", definition.ToArray()) + ")";
			if (!Exists)
			{
				Catalog.Run("CREATE TABLE " + table + create);
				Catalog.PendingTables.Remove(this);
				Exists = true;
				return;
			}
			var indexes = new List<string>();
			using (var command = Catalog.Sqlite.CreateCommand())
			{
				command.CommandText = "SELECT sql FROM sqlite_master WHERE type = 'index' AND tbl_name = @name AND sql IS NOT NULL";
				command.Parameters.Add(new SqliteParameter("@name", Name));
				using (var reader = command.ExecuteReader())
					while (reader.Read()) indexes.Add(reader.GetString(0));
			}
			string copied = string.Join(", ", Columns.Items.Where(c => c != added).Select(c => JetSql.Quote(c.Name)).ToArray());
			string building = JetSql.Quote(Name + "__new");
			Catalog.Run("PRAGMA foreign_keys=OFF");
			try
			{
				var sb = new StringBuilder("BEGIN; ");
				sb.Append("CREATE TABLE " + building + create + "; ");
				sb.Append("INSERT INTO " + building + " (" + copied + ") SELECT " + copied + " FROM " + table + "; ");
				sb.Append("DROP TABLE " + table + "; ");
				sb.Append("ALTER TABLE " + building + " RENAME TO " + table + "; ");
				foreach (string index in indexes) sb.Append(index + "; ");
				sb.Append("COMMIT");
				try
				{
					Catalog.Run(sb.ToString());
				}
				catch
				{
					try { JetEngine.Run(Catalog.Sqlite, "ROLLBACK"); } catch (SqliteException) { }
					throw;
				}
			}
			finally
			{
				Catalog.Run("PRAGMA foreign_keys=ON");
			}
		}
	}

	public class Column
	{
		internal int definedSize;
		internal string Default;
		private readonly Properties properties = new Properties();

		public Column()
		{
			properties["Autoincrement"].Value = false;
			properties["Nullable"].Value = false;
		}

		public string Name { get; set; }
		public DataTypeEnum Type { get; set; } = DataTypeEnum.adVarWChar;
		public int DefinedSize { get { return definedSize; } set { definedSize = value; } }
		public Catalog ParentCatalog { get; set; }
		public Properties Properties { get { return properties; } }
		public string RelatedColumn { get; set; }

		internal static DataTypeEnum TypeOf(string declared, out int size)
		{
			Match m = Regex.Match(declared ?? "", @"^\s*(\w+)\s*(?:\(\s*(\d+))?");
			size = m.Groups[2].Success ? int.Parse(m.Groups[2].Value) : 0;
			switch (m.Groups[1].Value.ToUpperInvariant())
			{
				case "BIT": case "BOOLEAN": case "YESNO": return DataTypeEnum.adBoolean;
				case "CHAR": return DataTypeEnum.adChar;
				case "DATETIME": case "DATE": return DataTypeEnum.adDate;
				case "TIME": return DataTypeEnum.adDBTime;
				case "CURRENCY": case "MONEY": case "DECIMAL": return DataTypeEnum.adCurrency;
				case "DOUBLE": case "FLOAT": return DataTypeEnum.adDouble;
				case "REAL": return DataTypeEnum.adSingle;
				case "SMALLINT": return DataTypeEnum.adSmallInt;
				case "INT": case "INTEGER": return DataTypeEnum.adInteger;
				case "BIGINT": return DataTypeEnum.adBigInt;
				case "MEMO": case "TEXT": return DataTypeEnum.adLongVarWChar;
				default: return DataTypeEnum.adVarWChar;
			}
		}

		internal bool NotNull { get { return !(bool)Properties["Nullable"].Value; } }
		internal bool AutoIncrement { get { return (bool)Properties["Autoincrement"].Value; } }

		/// <summary>Declared types that Mono.Data.Sqlite reads back as the .NET types Jet gives.</summary>
		internal string Definition()
		{
			if (AutoIncrement) return JetSql.Quote(Name) + " INTEGER PRIMARY KEY";
			string type;
			switch (Type)
			{
				case DataTypeEnum.adBoolean: type = "BIT"; break;
				case DataTypeEnum.adChar: type = "CHAR(" + Math.Max(DefinedSize, 1) + ") COLLATE NOCASE"; break;
				case DataTypeEnum.adDate: type = "DATETIME"; break;
				case DataTypeEnum.adDBTime: type = "TIME"; break;
				case DataTypeEnum.adCurrency: type = "CURRENCY"; break;
				case DataTypeEnum.adDouble: type = "DOUBLE"; break;
				case DataTypeEnum.adSingle: type = "REAL"; break;
				case DataTypeEnum.adSmallInt: case DataTypeEnum.adUnsignedSmallInt: type = "SMALLINT"; break;
				case DataTypeEnum.adInteger: case DataTypeEnum.adUnsignedInt: type = "INT"; break;
				case DataTypeEnum.adBigInt: case DataTypeEnum.adUnsignedBigInt: type = "BIGINT"; break;
				case DataTypeEnum.adLongVarWChar: type = "MEMO COLLATE NOCASE"; break;
				default: type = "VARCHAR(" + (DefinedSize > 0 ? DefinedSize : 255) + ") COLLATE NOCASE"; break;
			}
			// Jet keeps a Yes/No field at No when it is given no value, also one added to a table with rows
			bool yesNo = NotNull && Type == DataTypeEnum.adBoolean;
			if (Type == DataTypeEnum.adBoolean && Default == null) Default = "0";
			return JetSql.Quote(Name) + " " + type + (NotNull ? " NOT NULL" : "") + (yesNo ? " ON CONFLICT REPLACE" : "") + (Default != null ? " DEFAULT " + Default : "");
		}
	}

	public class Columns : IEnumerable
	{
		private readonly Table table;
		internal readonly List<Column> Items = new List<Column>();

		internal Columns(Table table) { this.table = table; }

		public int Count { get { return Items.Count; } }

		public Column this[object item]
		{
			get
			{
				if (item is int) return Items[(int)item];
				Column column = Items.Find(c => string.Equals(c.Name, (string)item, StringComparison.OrdinalIgnoreCase));
				if (column == null)
					throw new ArgumentException("Item cannot be found in the collection corresponding to the requested name or ordinal.");
				return column;
			}
		}

		/// <summary>A column object, or a column name (for the columns of a key).</summary>
		public void Append(object Item, DataTypeEnum Type = DataTypeEnum.adVarWChar, int DefinedSize = 0)
		{
			Column column = Item as Column ?? new Column { Name = (string)Item, Type = Type, DefinedSize = DefinedSize };
			Items.Add(column);
			if (table == null) return;
			if (table.Exists && Convert.ToInt64(Scalar("SELECT count(*) FROM " + JetSql.Quote(table.Name))) > 0)
				column.Properties["Nullable"].Value = true;
			try
			{
				table.Write(column);
			}
			catch
			{
				Items.Remove(column);
				throw;
			}
		}

		private object Scalar(string sql)
		{
			using (var command = table.Catalog.Sqlite.CreateCommand())
			{
				command.CommandText = sql;
				return command.ExecuteScalar();
			}
		}

		public IEnumerator GetEnumerator() { return Items.GetEnumerator(); }
	}

	public class Key
	{
		private readonly Columns columns = new Columns(null);

		public string Name { get; set; }
		public KeyTypeEnum Type { get; set; } = KeyTypeEnum.adKeyPrimary;
		public Columns Columns { get { return columns; } }
		public string RelatedTable { get; set; }
		public RuleEnum DeleteRule { get; set; }
		public RuleEnum UpdateRule { get; set; }

		internal string Definition()
		{
			string names = string.Join(", ", columns.Items.Select(c => JetSql.Quote(c.Name)).ToArray());
			string constraint = "CONSTRAINT " + JetSql.Quote(Name) + " ";
			if (Type == KeyTypeEnum.adKeyPrimary) return constraint + "PRIMARY KEY (" + names + ")";
			string related = string.Join(", ", columns.Items.Select(c => JetSql.Quote(c.RelatedColumn)).ToArray());
			return constraint + "FOREIGN KEY (" + names + ") REFERENCES " + JetSql.Quote(RelatedTable) + " (" + related + ")"
				+ (DeleteRule == RuleEnum.adRICascade ? " ON DELETE CASCADE" : "") + (UpdateRule == RuleEnum.adRICascade ? " ON UPDATE CASCADE" : "");
		}
	}

	public class Keys : IEnumerable
	{
		private readonly Table table;
		internal readonly List<Key> Items = new List<Key>();

		internal Keys(Table table) { this.table = table; }

		/// <summary>The key object's own type applies, as in ADOX.</summary>
		public void Append(object Item, KeyTypeEnum Type, object Column, string RelatedTable, string RelatedColumn)
		{
			// Item must be a Key object here. ADOX also accepts a key name together with Type,
			// Column, RelatedTable and RelatedColumn, but a name fails this cast, and those four
			// arguments are never read.
			var key = (Key)Item;
			if (Items.Exists(k => k.Type == KeyTypeEnum.adKeyPrimary) && key.Type == KeyTypeEnum.adKeyPrimary)
				throw new OleDbException("Primary key already exists.", JetEngine.Failed);
			Items.Add(key);
			try
			{
				table.Write(null);
			}
			catch
			{
				Items.Remove(key);
				throw;
			}
		}

		public IEnumerator GetEnumerator() { return Items.GetEnumerator(); }
	}

	public class Index
	{
		public string Name { get; set; }
	}

	/// <summary>Jet's index names belong to their table; in the file they are prefixed with it.</summary>
	public class Indexes : IEnumerable
	{
		private readonly Table table;
		private readonly List<Index> items = new List<Index>();

		internal Indexes(Table table)
		{
			this.table = table;
			if (!table.Exists) return;
			using (var command = table.Catalog.Sqlite.CreateCommand())
			{
				command.CommandText = "SELECT name FROM sqlite_master WHERE type = 'index' AND tbl_name = @name AND sql IS NOT NULL";
				command.Parameters.Add(new SqliteParameter("@name", table.Name));
				using (var reader = command.ExecuteReader())
					while (reader.Read())
					{
						string name = reader.GetString(0);
						items.Add(new Index { Name = name.StartsWith(table.Name + ".") ? name.Substring(table.Name.Length + 1) : name });
					}
			}
		}

		/// <summary>
		/// Only an index name and one column name are taken; ADOX Indexes.Append also accepts an
		/// Index object and an array of column names.
		/// </summary>
		public void Append(string name, string column)
		{
			table.Catalog.Run("CREATE INDEX " + JetSql.Quote(table.Name + "." + name) + " ON " + JetSql.Quote(table.Name) + " (" + JetSql.Quote(column) + ")");
			items.Add(new Index { Name = name });
		}

		public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
	}

	public class Property
	{
		public object Value { get; set; }
	}

	public class Properties
	{
		private readonly Dictionary<string, Property> items = new Dictionary<string, Property>(StringComparer.OrdinalIgnoreCase);

		public Property this[object item]
		{
			get
			{
				Property property;
				// A name not yet present gives a new, empty Property here. In ADOX, a property
				// name the collection does not hold is an error.
				if (!items.TryGetValue((string)item, out property))
					items.Add((string)item, property = new Property());
				return property;
			}
		}
	}

	/// <summary>A saved query; setting Command saves its text.</summary>
	public class Procedure
	{
		private readonly Catalog catalog;
		internal bool IsView;

		internal Procedure(Catalog catalog, string name, bool isView)
		{
			this.catalog = catalog;
			Name = name;
			IsView = isView;
		}

		public string Name { get; private set; }

		public object Command
		{
			get { return new ADODB.Command { Name = Name, CommandText = JetEngine.SavedQuery(catalog.Sqlite, Name) }; }
			set { JetEngine.SaveQuery(catalog.Sqlite, Name, ((ADODB.Command)value).CommandText); }
		}
	}

	public class View
	{
		private readonly Procedure query;
		internal View(Procedure query) { this.query = query; }
		public string Name { get { return query.Name; } }
		public object Command { get { return query.Command; } set { query.Command = value; } }
	}

	public class Views : IEnumerable
	{
		private readonly List<View> items;
		internal Views(IEnumerable<Procedure> queries) { items = queries.Select(q => new View(q)).ToList(); }
		public int Count { get { return items.Count; } }
		/// <summary>
		/// Only an ordinal is taken here; ADOX Views also finds an item by its name.
		/// </summary>
		public View this[int index] { get { return items[index]; } }
		public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
	}

	public class Procedures : IEnumerable
	{
		private readonly Catalog catalog;
		private readonly List<Procedure> items;

		internal Procedures(Catalog catalog, IEnumerable<Procedure> queries)
		{
			this.catalog = catalog;
			items = queries.ToList();
		}

		public int Count { get { return items.Count; } }
		/// <summary>
		/// Only an ordinal is taken here; ADOX Procedures also finds an item by its name.
		/// </summary>
		public Procedure this[int index] { get { return items[index]; } }

		public void Append(string Name, object Command)
		{
			if (catalog.Queries.Exists(q => string.Equals(q.Name, Name, StringComparison.OrdinalIgnoreCase)))
				throw new OleDbException("Object '" + Name + "' already exists.", JetEngine.Failed);
			string sql = ((ADODB.Command)Command).CommandText;
			JetEngine.SaveQuery(catalog.Sqlite, Name, sql);
			var query = new Procedure(catalog, Name, JetEngine.IsView(catalog.Sqlite, sql));
			catalog.Queries.Add(query);
			items.Add(query);
		}

		public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
	}
}

namespace ADODB
{
	/// <summary>Stand-in for ADODB.Connection: an open Jet (SQLite) file for ADOX.</summary>
	public class Connection
	{
		internal SqliteConnection Inner;

		public void Open(string ConnectionString = "", string UserID = "", string Password = "", int Options = -1)
		{
			if (Inner != null)
				throw new InvalidOperationException("Operation is not allowed when the object is open.");
			// Only the data source of the connection string is used. UserID, Password and Options
			// are never read, unlike ADO, which hands them to the provider.
			Inner = JetEngine.Open(JetEngine.DataSource(ConnectionString), false);
		}

		public void Close()
		{
			if (Inner == null)
				throw new InvalidOperationException("Operation is not allowed when the object is closed.");
			Inner.Dispose();
			Inner = null;
		}
	}

	public class ConnectionClass : Connection { }

	/// <summary>Stand-in for ADODB.Command: a saved query's name and text.</summary>
	public class Command
	{
		public string Name { get; set; }
		public string CommandText { get; set; }
	}
}

namespace JRO
{
	/// <summary>Stand-in for JRO.JetEngine: compacting writes a copy of the file compacted by SQLite (VACUUM).</summary>
	public class JetEngine
	{
		public void CompactDatabase(string SourceConnection, string Destconnection)
		{
			// Only the data source of each connection string is used here, so settings that JRO
			// reads from the destination string, such as the engine type, have no effect.
			string destination = System.Data.OleDb.JetEngine.FilePath(System.Data.OleDb.JetEngine.DataSource(Destconnection));
			if (System.IO.File.Exists(destination))
				throw new OleDbException("Database already exists.", System.Data.OleDb.JetEngine.Failed);
			using (SqliteConnection source = System.Data.OleDb.JetEngine.Open(System.Data.OleDb.JetEngine.DataSource(SourceConnection), false))
			using (var command = source.CreateCommand())
			{
				command.CommandText = "VACUUM INTO @destination";
				command.Parameters.Add(new SqliteParameter("@destination", destination));
				try
				{
					command.ExecuteNonQuery();
				}
				catch (SqliteException e)
				{
					throw System.Data.OleDb.JetEngine.Error(e);
				}
			}
		}
	}
}
