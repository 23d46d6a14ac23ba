// Stand-in for System.Data.OleDb (the OLE DB .NET provider with the Jet 4.0 provider under it), which Mono does not
// implement: the classes the code calls, on the System.Data.Common bases, handing every call on to Mono.Data.Sqlite.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.Common;
using Mono.Data.Sqlite;

namespace System.Data.OleDb
{
	public enum OleDbType
	{
		Integer = 3
	}

	public sealed class OleDbSchemaGuid
	{
		public static readonly Guid Tables = new Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d");
	}

	public sealed class OleDbException : DbException
	{
		internal OleDbException(string message, int errorCode) : base(message, errorCode) { }
		internal OleDbException(string message, int errorCode, Exception inner) : base(message, inner) { HResult = errorCode; }
	}

	public sealed class OleDbConnection : DbConnection
	{
		private string connectionString = "";
		internal SqliteConnection Inner;
		internal OleDbTransaction CurrentTransaction;

		public OleDbConnection() { }
		public OleDbConnection(string connectionString) { ConnectionString = connectionString; }

		public override string ConnectionString
		{
			get { return connectionString; }
			set { connectionString = value ?? ""; }
		}
		public override string Database { get { return ""; } }
		public override string DataSource { get { return JetEngine.DataSource(connectionString); } }
		public override string ServerVersion { get { return "04.00.0000"; } }
		public override ConnectionState State { get { return Inner == null ? ConnectionState.Closed : ConnectionState.Open; } }

		public override void Open()
		{
			if (Inner != null)
				throw new InvalidOperationException("The connection is already Open (state=Open).");
			if (DataSource == "")
				throw new InvalidOperationException("The ConnectionString property has not been initialized.");
			Inner = JetEngine.Open(DataSource, false);
			OnStateChange(new StateChangeEventArgs(ConnectionState.Closed, ConnectionState.Open));
		}

		public override void Close()
		{
			if (Inner == null) return;
			if (CurrentTransaction != null) CurrentTransaction.Rollback();
			Inner.Dispose();
			Inner = null;
			OnStateChange(new StateChangeEventArgs(ConnectionState.Open, ConnectionState.Closed));
		}

		public override void ChangeDatabase(string databaseName) { throw new NotSupportedException(); }

		public new OleDbTransaction BeginTransaction() { return (OleDbTransaction)BeginDbTransaction(IsolationLevel.ReadCommitted); }
		/// <summary>
		/// The isolation level asked for is ignored: every transaction is a plain SQLite one and
		/// reports ReadCommitted. The real provider starts one at the requested level.
		/// </summary>
		protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel)
		{
			if (Inner == null)
				throw new InvalidOperationException("BeginTransaction requires an open and available Connection.");
			if (CurrentTransaction != null)
				throw new InvalidOperationException("OleDbConnection does not support parallel transactions.");
			CurrentTransaction = new OleDbTransaction(this, Inner.BeginTransaction());
			return CurrentTransaction;
		}

		protected override DbCommand CreateDbCommand() { return new OleDbCommand(null, this); }

		/// <summary>Tables restricted as {catalog, schema, name, type}; Jet's user tables have type TABLE.</summary>
		public DataTable GetOleDbSchemaTable(Guid schema, object[] restrictions)
		{
			if (Inner == null)
				throw new InvalidOperationException("GetOleDbSchemaTable requires an open and available Connection.");
			if (schema != OleDbSchemaGuid.Tables)
				throw new ArgumentException("The schema is not supported.");
			var table = new DataTable("Tables");
			table.Columns.Add("TABLE_CATALOG");
			table.Columns.Add("TABLE_SCHEMA");
			table.Columns.Add("TABLE_NAME");
			table.Columns.Add("TABLE_TYPE");
			string name = restrictions != null && restrictions.Length > 2 ? restrictions[2] as string : null;
			string type = restrictions != null && restrictions.Length > 3 ? restrictions[3] as string : null;
			if (type == null || type == "TABLE")
				foreach (string t in JetEngine.TableNames(Inner))
					if (name == null || string.Equals(name, t, StringComparison.OrdinalIgnoreCase))
						table.Rows.Add(null, null, t, "TABLE");
			return table;
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing) Close();
			base.Dispose(disposing);
		}
	}

	public sealed class OleDbTransaction : DbTransaction
	{
		private OleDbConnection connection;
		internal SqliteTransaction Inner;

		internal OleDbTransaction(OleDbConnection connection, SqliteTransaction inner)
		{
			this.connection = connection;
			Inner = inner;
		}

		public new OleDbConnection Connection { get { return connection; } }
		protected override DbConnection DbConnection { get { return connection; } }
		public override IsolationLevel IsolationLevel { get { return IsolationLevel.ReadCommitted; } }

		public override void Commit() { End(true); }
		public override void Rollback() { End(false); }

		private void End(bool commit)
		{
			if (connection == null)
				throw new InvalidOperationException("This OleDbTransaction has completed; it is no longer usable.");
			try
			{
				if (commit) Inner.Commit(); else Inner.Rollback();
			}
			catch (SqliteException e)
			{
				throw JetEngine.Error(e);
			}
			finally
			{
				connection.CurrentTransaction = null;
				connection = null;
			}
		}
	}

	public sealed class OleDbParameter : DbParameter
	{
		private string name = "";
		private string sourceColumn = "";

		public OleDbParameter() { }
		public OleDbParameter(string name, object value) { ParameterName = name; Value = value; }
		public OleDbParameter(string name, OleDbType dataType) { ParameterName = name; OleDbType = dataType; }

		public OleDbType OleDbType { get; set; }
		/// <summary>
		/// These properties only keep what is set. DbType is inferred neither from Value nor from
		/// OleDbType and starts as AnsiString. Direction starts at 0, which is no
		/// ParameterDirection member, whereas the real parameter infers its type from the value and
		/// defaults to Input.
		/// </summary>
		public override DbType DbType { get; set; }
		public override ParameterDirection Direction { get; set; }
		public override bool IsNullable { get; set; }
		public override string ParameterName { get { return name; } set { name = value ?? ""; } }
		public override int Size { get; set; }
		public override string SourceColumn { get { return sourceColumn; } set { sourceColumn = value ?? ""; } }
		public override bool SourceColumnNullMapping { get; set; }
		public override DataRowVersion SourceVersion { get; set; } = DataRowVersion.Current;
		public override object Value { get; set; }
		public override void ResetDbType() { DbType = DbType.Object; }
	}

	public sealed class OleDbParameterCollection : DbParameterCollection
	{
		private readonly List<OleDbParameter> items = new List<OleDbParameter>();

		public new OleDbParameter this[int index] { get { return items[index]; } set { items[index] = value; } }

		public OleDbParameter Add(OleDbParameter value) { items.Add(value); return value; }
		[EditorBrowsable(EditorBrowsableState.Never)]
		public OleDbParameter Add(string name, object value) { return Add(new OleDbParameter(name, value)); }
		public OleDbParameter AddWithValue(string name, object value) { return Add(new OleDbParameter(name, value)); }

		public override int Add(object value) { items.Add((OleDbParameter)value); return items.Count - 1; }
		public override void AddRange(Array values) { foreach (object v in values) Add(v); }
		public override void Clear() { items.Clear(); }
		public override bool Contains(object value) { return items.Contains((OleDbParameter)value); }
		public override bool Contains(string value) { return IndexOf(value) >= 0; }
		public override void CopyTo(Array array, int index) { ((ICollection)items).CopyTo(array, index); }
		public override int Count { get { return items.Count; } }
		public override IEnumerator GetEnumerator() { return items.GetEnumerator(); }
		public override int IndexOf(object value) { return items.IndexOf((OleDbParameter)value); }
		/// <summary>
		/// The name match is case-sensitive, and a missing name gives -1. The string overloads
		/// below therefore throw ArgumentOutOfRangeException from the list, whereas the real
		/// collection also matches names ignoring case and throws IndexOutOfRangeException for a
		/// name it lacks.
		/// </summary>
		public override int IndexOf(string parameterName) { return items.FindIndex(p => p.ParameterName == parameterName); }
		public override void Insert(int index, object value) { items.Insert(index, (OleDbParameter)value); }
		public override bool IsFixedSize { get { return false; } }
		public override bool IsReadOnly { get { return false; } }
		public override bool IsSynchronized { get { return false; } }
		public override void Remove(object value) { items.Remove((OleDbParameter)value); }
		public override void RemoveAt(int index) { items.RemoveAt(index); }
		public override void RemoveAt(string parameterName) { items.RemoveAt(IndexOf(parameterName)); }
		public override object SyncRoot { get { return items; } }
		protected override DbParameter GetParameter(int index) { return items[index]; }
		protected override DbParameter GetParameter(string parameterName) { return items[IndexOf(parameterName)]; }
		protected override void SetParameter(int index, DbParameter value) { items[index] = (OleDbParameter)value; }
		protected override void SetParameter(string parameterName, DbParameter value) { items[IndexOf(parameterName)] = (OleDbParameter)value; }
	}

	/// <summary>
	/// Text is Jet SQL; CommandType.StoredProcedure, or text that is only a name, runs the saved query of
	/// that name. Parameters are bound by position.
	/// </summary>
	public sealed class OleDbCommand : DbCommand
	{
		private readonly OleDbParameterCollection parameters = new OleDbParameterCollection();
		private OleDbConnection connection;

		public OleDbCommand() { CommandType = CommandType.Text; }
		public OleDbCommand(string commandText) : this() { CommandText = commandText; }
		public OleDbCommand(string commandText, OleDbConnection connection) : this(commandText) { this.connection = connection; }
		public OleDbCommand(string commandText, OleDbConnection connection, OleDbTransaction transaction) : this(commandText, connection) { Transaction = transaction; }

		public override string CommandText { get; set; }
		/// <summary>
		/// CommandTimeout starts at 0 and is never applied, and UpdatedRowSource starts at None.
		/// The real command starts at 30 seconds and Both.
		/// </summary>
		public override int CommandTimeout { get; set; }
		public override CommandType CommandType { get; set; }
		public override bool DesignTimeVisible { get; set; }
		public override UpdateRowSource UpdatedRowSource { get; set; }
		public new OleDbConnection Connection { get { return connection; } set { connection = value; } }
		protected override DbConnection DbConnection { get { return connection; } set { connection = (OleDbConnection)value; } }
		public new OleDbTransaction Transaction { get; set; }
		protected override DbTransaction DbTransaction { get { return Transaction; } set { Transaction = (OleDbTransaction)value; } }
		public new OleDbParameterCollection Parameters { get { return parameters; } }
		protected override DbParameterCollection DbParameterCollection { get { return parameters; } }

		public override void Cancel() { }
		/// <summary>
		/// Cancel and Prepare do nothing here; the real Prepare checks for an open connection.
		/// </summary>
		public override void Prepare() { }
		protected override DbParameter CreateDbParameter() { return new OleDbParameter(); }

		public new OleDbDataReader ExecuteReader() { return ExecuteReader(CommandBehavior.Default); }
		public new OleDbDataReader ExecuteReader(CommandBehavior behavior)
		{
			return JetEngine.Execute(this, c => new OleDbDataReader(c.ExecuteReader(behavior & ~CommandBehavior.CloseConnection), c,
				(behavior & CommandBehavior.CloseConnection) != 0 ? connection : null));
		}
		protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) { return ExecuteReader(behavior); }

		public override int ExecuteNonQuery()
		{
			return JetEngine.Execute(this, c => { using (c) return c.ExecuteNonQuery(); });
		}

		public override object ExecuteScalar()
		{
			using (OleDbDataReader reader = ExecuteReader())
				return reader.Read() ? reader.GetValue(0) : null;
		}
	}

	/// <summary>Values as Jet gives them: a whole number the query computes (Count and the like) or an auto number is an Int32.</summary>
	public sealed class OleDbDataReader : DbDataReader
	{
		private readonly SqliteDataReader inner;
		private readonly SqliteCommand command;
		private readonly OleDbConnection closeConnection;

		internal OleDbDataReader(SqliteDataReader inner, SqliteCommand command, OleDbConnection closeConnection)
		{
			this.inner = inner;
			this.command = command;
			this.closeConnection = closeConnection;
		}

		public override void Close()
		{
			if (inner.IsClosed) return;
			inner.Close();
			command.Dispose();
			if (closeConnection != null) closeConnection.Close();
		}

		public override int Depth { get { return 0; } }
		public override int FieldCount { get { return inner.FieldCount; } }
		public override bool HasRows { get { return inner.HasRows; } }
		public override bool IsClosed { get { return inner.IsClosed; } }
		public override int RecordsAffected { get { return inner.RecordsAffected; } }
		public override object this[int ordinal] { get { return GetValue(ordinal); } }
		public override object this[string name] { get { return GetValue(GetOrdinal(name)); } }
		public override bool NextResult() { return inner.NextResult(); }
		public override bool Read()
		{
			try { return inner.Read(); }
			catch (SqliteException e) { throw JetEngine.Error(e); }
		}
		public override DataTable GetSchemaTable() { return inner.GetSchemaTable(); }
		public override IEnumerator GetEnumerator() { return new DbEnumerator(this); }
		public override string GetDataTypeName(int ordinal) { return inner.GetDataTypeName(ordinal); }
		public override Type GetFieldType(int ordinal)
		{
			Type type = inner.GetFieldType(ordinal);
			return type == typeof(long) && (string.IsNullOrEmpty(inner.GetDataTypeName(ordinal)) || inner.GetDataTypeName(ordinal) == "INTEGER") ? typeof(int) : type;
		}
		public override string GetName(int ordinal) { return inner.GetName(ordinal); }
		public override int GetOrdinal(string name) { return inner.GetOrdinal(name); }
		public override object GetValue(int ordinal) { return JetEngine.Value(inner.GetValue(ordinal), inner.GetDataTypeName(ordinal)); }
		public override int GetValues(object[] values)
		{
			int n = Math.Min(values.Length, FieldCount);
			for (int i = 0; i < n; i++) values[i] = GetValue(i);
			return n;
		}
		public override bool IsDBNull(int ordinal) { return inner.IsDBNull(ordinal); }
		public override bool GetBoolean(int ordinal) { return Convert.ToBoolean(GetValue(ordinal)); }
		public override byte GetByte(int ordinal) { return Convert.ToByte(GetValue(ordinal)); }
		public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length) { return inner.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length); }
		public override char GetChar(int ordinal) { return Convert.ToChar(GetValue(ordinal)); }
		public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length) { return inner.GetChars(ordinal, dataOffset, buffer, bufferOffset, length); }
		public override DateTime GetDateTime(int ordinal) { return Convert.ToDateTime(GetValue(ordinal)); }
		public override decimal GetDecimal(int ordinal) { return Convert.ToDecimal(GetValue(ordinal)); }
		public override double GetDouble(int ordinal) { return Convert.ToDouble(GetValue(ordinal)); }
		public override float GetFloat(int ordinal) { return Convert.ToSingle(GetValue(ordinal)); }
		public override Guid GetGuid(int ordinal) { return inner.GetGuid(ordinal); }
		public override short GetInt16(int ordinal) { return Convert.ToInt16(GetValue(ordinal)); }
		public override int GetInt32(int ordinal) { return Convert.ToInt32(GetValue(ordinal)); }
		public override long GetInt64(int ordinal) { return Convert.ToInt64(GetValue(ordinal)); }
		public override string GetString(int ordinal) { return (string)GetValue(ordinal); }
	}

	public sealed class OleDbDataAdapter : DbDataAdapter
	{
		/// <summary>
		/// The event is internal, so code outside this assembly cannot subscribe to RowUpdating.
		/// The adapter also has no RowUpdated event, whereas the real adapter exposes both
		/// publicly.
		/// </summary>
		internal event EventHandler<RowUpdatingEventArgs> RowUpdating;

		public OleDbDataAdapter(OleDbCommand selectCommand) { SelectCommand = selectCommand; }
		public OleDbDataAdapter(string selectCommandText, OleDbConnection selectConnection) { SelectCommand = new OleDbCommand(selectCommandText, selectConnection); }
		public OleDbDataAdapter(string selectCommandText, string selectConnectionString) : this(selectCommandText, new OleDbConnection(selectConnectionString)) { }

		public new OleDbCommand SelectCommand { get { return (OleDbCommand)base.SelectCommand; } set { base.SelectCommand = value; } }
		public new OleDbCommand InsertCommand { get { return (OleDbCommand)base.InsertCommand; } set { base.InsertCommand = value; } }
		public new OleDbCommand UpdateCommand { get { return (OleDbCommand)base.UpdateCommand; } set { base.UpdateCommand = value; } }

		protected override void OnRowUpdating(RowUpdatingEventArgs value)
		{
			if (RowUpdating != null) RowUpdating(this, value);
		}
	}

	public sealed class OleDbCommandBuilder : DbCommandBuilder
	{
		public OleDbCommandBuilder(OleDbDataAdapter adapter) { DataAdapter = adapter; }

		public new OleDbCommand GetInsertCommand() { return (OleDbCommand)base.GetInsertCommand(); }
		public new OleDbCommand GetUpdateCommand() { return (OleDbCommand)base.GetUpdateCommand(); }

		/// <summary>
		/// The parameters the builder makes keep their default types here. The real builder sets
		/// OleDbType, precision and scale from the schema row of each column.
		/// </summary>
		protected override void ApplyParameterInfo(DbParameter parameter, DataRow row, StatementType statementType, bool whereClause) { }
		protected override string GetParameterName(int parameterOrdinal) { return "p" + parameterOrdinal; }
		protected override string GetParameterName(string parameterName) { return "@" + parameterName; }
		protected override string GetParameterPlaceholder(int parameterOrdinal) { return "?"; }

		protected override void SetRowUpdatingHandler(DbDataAdapter adapter)
		{
			var jetAdapter = (OleDbDataAdapter)adapter;
			if (adapter == DataAdapter)
				jetAdapter.RowUpdating -= Handler;
			else
				jetAdapter.RowUpdating += Handler;
		}

		private void Handler(object sender, RowUpdatingEventArgs e) { RowUpdatingHandler(e); }
	}
}
