/*
 * Copies a database's table definitions, data and stored queries out to .xsd and .xml files, and
 * turns query files back into views or procedures in a target database. SchemaManager reads tables
 * through OleDb and an ADOX catalog into a cached DataSet and writes the files. dataLayer keeps
 * one static, process-wide list of Connection wrappers through which commands are run.
 * dataLayer.ExportDatabase chains a SchemaManager export into Catalogue.CreateDatabase to rebuild
 * a database from those files, then deletes them. The other classes build configuration paths, run
 * a fixed list of erase queries through the batch path, and drop, copy or look up tables.
 */
using System;
using BRAROZO.SME.Financials.CustomExceptions;
using System.IO;
using System.Xml;
using System.Text;
using System.Data;
using System.Data.OleDb;
using System.Windows.Forms;
using System.Diagnostics;
using System.Collections;
using ADODB;
using Connection=BRAROZO.Core.DataAccess.Connection;
using ADOX;

namespace BRAROZO.Core.DataAccess
{
	#region SchemaManager
	/// <summary>
	/// Public methods return -1 on success and 0 when a setting is empty, a file is absent or an
	/// exception was caught and printed. Table definitions are cached in _schemaSet between calls.
	/// </summary>
	internal class SchemaManager
	{
		/// <summary>
		/// Replaced by GetTableDefs, which opens it and leaves it open; every table adapter fills
		/// through it.
		/// </summary>
		private OleDbConnection _oleDbConn = new OleDbConnection();
		/// <summary>
		/// Null until GetTableDefs succeeds. ExportData and the Generate methods reuse it rather
		/// than reloading.
		/// </summary>
		private DataSet _schemaSet = null;

		private string _connectBroker = "";
		private string _outputDir = "";
		private string _databaseName = "";
		private string _queryDefFile = "";

		/// <summary>
		/// The bracketed table name and an optional ORDER BY clause are appended to this.
		/// </summary>
		private const string tableSQL = "SELECT * FROM ";
		private const string tableNode = "table";
		private const string columnNode = "column";
		private const string constraintNode = "constraint"; 

		/// <summary>
		/// These names set the element layout of the query file: Queries, then Query rows, each
		/// with Name and Sql. The reader-based ImportQueryDefs counts on that layout.
		/// </summary>
		private const string _setName = "Queries";
		private const string _tableName = "Query";
		private const string _nameCol = "Name";
		private const string _queryCol = "Sql";

		public string ConnectString
		{
			get{return _connectBroker;}
			set{_connectBroker = value;}
		}

		public string DatabaseName
		{
			get{return _databaseName;}
			set{_databaseName = value;}
		}

		public string OutputDirectory
		{
			get{return _outputDir;}
			set{_outputDir = value;}
		}

		public string QueryFileURL
		{
			get{return _queryDefFile;}
			set{_queryDefFile = value;}
		}

		public SchemaManager()
		{
		}

		/// <summary>
		/// An empty string leaves nothing loaded. Any other value loads all table definitions at
		/// once, which opens connections and leaves _schemaSet null if the load fails.
		/// </summary>
		public SchemaManager(string connectString)
		{
			if(connectString != "")
			{
				_connectBroker = connectString;
				_schemaSet = this.GetTableDefs();
			}
		}

		/// <summary>
		/// Compares names ignoring case. Null means the catalog has no such table, and callers then
		/// skip key and column handling.
		/// </summary>
		private Table GetTable(Catalog cat, string name)
		{
			foreach(ADOX.Table t in cat.Tables)
			{
				if(t.Name.ToLower() == name.ToLower())
					return t;
			}
			return null;
		}

		/// <summary>
		/// Views and procedures are searched as one set of names. A case-insensitive match in
		/// either counts as existing.
		/// </summary>
		private static bool ViewExists(Catalog cat, string viewName)
		{
			foreach(ADOX.View v in cat.Views)
			{
				if(v.Name.ToLower() == viewName.ToLower())
					return true;
			}
			foreach(ADOX.Procedure p in cat.Procedures)
			{
				if(p.Name.ToLower() == viewName.ToLower())
					return true;
			}
			return false;
		}

        /// <summary>
        /// Also updates a match: when a view or procedure of that name has different command text,
        /// the new text is set and the command is assigned back so the catalog takes it. It returns
        /// true for any match, changed or not, so callers append only names that are new.
        /// </summary>
        private static bool ViewExists(Catalog cat, string viewName, string CommandText)
		{
			foreach(ADOX.View v in cat.Views)
			{
				if(v.Name.ToLower() == viewName.ToLower())
				{
					ADODB.Command tmpCommand = (ADODB.Command)v.Command;
					if(tmpCommand.CommandText != CommandText)
					{
						tmpCommand.CommandText = CommandText;
						v.Command = tmpCommand;
					}
					return true;
				}
			}
			foreach(ADOX.Procedure p in cat.Procedures)
			{
				if(p.Name.ToLower() == viewName.ToLower())
				{
					ADODB.Command tmpCommand = (ADODB.Command)p.Command;
					if(tmpCommand.CommandText != CommandText)
					{
						tmpCommand.CommandText = CommandText;
						p.Command = tmpCommand;
					}
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Builds one DataTable per user table; the "TABLE" restriction leaves out views and system
		/// tables. Each table then gets autoincrement and nullability flags, its primary key and
		/// named constraints from the ADOX catalog. Any exception prints its message and returns
		/// null instead of a partial DataSet.
		/// </summary>
		private DataSet GetTableDefs()
		{
			_oleDbConn = new OleDbConnection(_connectBroker);
			_oleDbConn.Open();
			DataSet ds = new DataSet("schema");
			try
			{
				// The restriction slots are catalog, schema, table name and table type.
				DataTable dt = this._oleDbConn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, new object [] {null,null,null,"TABLE"});

				Catalog cat = new Catalog();
				Table tbl = null;
				ADODB.Connection cn = new ADODB.Connection();
				// A second connection, through ADODB, feeds the ADOX catalog. The catalog supplies
				// keys and column properties that the OleDb schema table lacks.
				cn.Open(_connectBroker,"","",0);
				cat.ActiveConnection = cn;
 
				if(dt.Rows.Count > 0)
				{
					string tableName = "";
					foreach (DataRow r in dt.Rows)
					{
						StringBuilder sb = new StringBuilder();
						tbl = GetTable(cat, r["TABLE_NAME"].ToString());
						if(tbl != null)
						{
							// Rows are fetched in primary-key order, so the exported data keeps
							// that order. A key on (A, B) adds " ORDER BY [A] ASC , [B] ASC ".
							foreach(ADOX.Key k in tbl.Keys)
							{
								if(k.Type == ADOX.KeyTypeEnum.adKeyPrimary && k.Columns.Count > 0)
								{
									string pad = "";
									sb.Append(" ORDER BY ");
									foreach(ADOX.Column c in k.Columns)
									{
										sb.Append(pad);
										sb.Append("[" + c.Name + "]");
										sb.Append(" ASC ");
										pad = ", ";
									}
								}
							}
						}
						tableName = string.Format("[{0}]",r["TABLE_NAME"].ToString()); //Cover for spaces in table names.
                        
						// For a table "Sales Lines" keyed on Id the query is "SELECT * FROM [Sales
						// Lines] ORDER BY [Id] ASC ".
						OleDbDataAdapter da = new OleDbDataAdapter(tableSQL + tableName + sb.ToString(), _oleDbConn);
						DataSet tmp = new DataSet();
						da.Fill(tmp);
						// The first Fill only provides a column layout. Clone copies columns, not
						// rows, so the second Fill loads the data into a table named with
						// brackets, and those bracketed names appear in the written files.
						DataTable dataTable = tmp.Tables[0].Clone();
						dataTable.TableName = tableName;
						da.Fill(dataTable);

						if(tbl != null)
						{
							foreach(ADOX.Column c in tbl.Columns)
							{
								// The provider's column properties are cast straight to bool. A
								// property missing or not boolean throws, and the whole load ends
								// in the catch.
								if((bool)c.Properties["Autoincrement"].Value)
									dataTable.Columns[c.Name].AutoIncrement = true;
														
								if((bool)c.Properties["Nullable"].Value)
									dataTable.Columns[c.Name].AllowDBNull = true;
							}

							// A key with columns becomes either the primary key or a
							// UniqueConstraint under the key's name; the false argument marks it
							// as not primary. Every other ADOX key type therefore becomes a unique
							// constraint.
							foreach(ADOX.Key k in tbl.Keys)
							{
								int count = k.Columns.Count;
								if(count > 0)
								{
									System.Data.DataColumn [] ck = new System.Data.DataColumn [count];
									for(int i = 0; i < k.Columns.Count; i++)
										ck[i] = dataTable.Columns[k.Columns[i].Name];

									if(k.Type == ADOX.KeyTypeEnum.adKeyPrimary)
										dataTable.PrimaryKey = ck;
									else
										dataTable.Constraints.Add(k.Name,ck, false);
								}
							}
						}
						ds.Tables.Add(dataTable);
						dataTable = null;
						tmp = null;
					}
				}
			}
			catch(Exception x)
			{
				Console.WriteLine(x.Message);
				return null;
			}
			return ds;
		}


		/// <summary>
		/// Writes every view and then every procedure as a Query row of name and SQL text, with
		/// carriage returns replaced by spaces. WriteXml runs in finally, so rows gathered before
		/// an error are still saved. The return value is always "".
		/// </summary>
		private string GetQueryDefs(string fileName)
		{
			DataSet ds = new DataSet(_setName);
			ds.Tables.Add(_tableName);
			ds.Tables[_tableName].Columns.Add(_nameCol); //Name
			ds.Tables[_tableName].Columns.Add(_queryCol); //SQL
			try
			{
				Catalog cat = new Catalog();
				ADODB.Connection cn = new ADODB.Connection();
				cn.Open(_connectBroker,"","",0);
				cat.ActiveConnection = cn;

				// The return still runs the finally block, so a database with no views or
				// procedures yields a file with an empty Query table.
				if(cat.Views.Count == 0 && cat.Procedures.Count == 0)
					return "";

				for(int i = 0; i < cat.Views.Count; i++)
				{
					ADODB.Command cmd = (ADODB.Command)cat.Views[i].Command;

					DataRow dr = ds.Tables[_tableName].NewRow();
					dr[_nameCol] = cat.Views[i].Name;
					dr[_queryCol] = cmd.CommandText.Replace('\r',' ');
					ds.Tables[_tableName].Rows.Add(dr);
				}

				for(int i = 0; i < cat.Procedures.Count; i++)
				{
					ADODB.Command cmd = (ADODB.Command)cat.Procedures[i].Command;

					DataRow dr = ds.Tables[_tableName].NewRow();
					dr[_nameCol] = cat.Procedures[i].Name;
					dr[_queryCol] = cmd.CommandText.Replace('\r',' ');
					ds.Tables[_tableName].Rows.Add(dr);
				}
			}
			catch(Exception x)
			{
				Console.WriteLine(x.Message);
			}
			finally
			{
				ds.WriteXml(fileName,XmlWriteMode.IgnoreSchema);
			}
			return "";
		}

		/// <summary>
		/// Loads the definitions when none are cached. With directory C:\out and name Books it
		/// writes C:\out\Books.xsd.
		/// </summary>
		private void GenerateSchemaFile()
		{
			if(_schemaSet == null && _connectBroker != "")
				_schemaSet = this.GetTableDefs();
			if(_schemaSet.Tables.Count > 0)
				_schemaSet.WriteXmlSchema(String.Format(@"{0}\{1}.xsd", _outputDir, _databaseName));
		}

		/// <summary>
		/// FileMode.CreateNew throws when the .xml file already exists, so a leftover file from an
		/// earlier export stops the write. The exception reaches the caller's catch.
		/// </summary>
		private void GenerateDataFile()
		{
			if(_schemaSet == null && _connectBroker != "")
				_schemaSet = this.GetTableDefs();

			if(_schemaSet.Tables.Count > 0)
			{
				FileStream fileStream = new FileStream(String.Format(@"{0}\{1}.xml", _outputDir, _databaseName), FileMode.CreateNew);
				_schemaSet.WriteXml(fileStream, XmlWriteMode.IgnoreSchema);
				fileStream.Close();
			}
		}

		/// <summary>
		/// Writes the "&lt;name&gt;_qry.xml" file only. The returned string is not used.
		/// </summary>
		private void GenerateQueryFile()
		{
			string retStr="";
			if(_connectBroker != "")
				retStr = GetQueryDefs(String.Format(@"{0}\{1}_qry.xml",_outputDir,_databaseName));
		}

		/// <summary>
		/// Walks the XML as a flat stream of nodes. A text node that is not empty is taken as a
		/// query name, and three Reads later the reader is on its SQL text. A name that already
		/// exists has its text updated, and a new name is appended as a procedure.
		/// </summary>
		public int ImportQueryDefs()
		{
			if(this._queryDefFile != "" && File.Exists(this._queryDefFile) && this._connectBroker != "")
			{
				try
				{
					XmlTextReader reader = new XmlTextReader(_queryDefFile);
					reader.WhitespaceHandling = WhitespaceHandling.None;
					reader.DtdProcessing = DtdProcessing.Prohibit;
					reader.MoveToContent();
					Catalog cat = new Catalog();
					ADODB.Connection cn = new ADODB.Connection();
					cn.Open(_connectBroker,"","",0);
					cat.ActiveConnection = cn;

					while(!reader.EOF)
					{
						ADODB.Command newCmd = new ADODB.Command();
						if(reader.Value != "" && reader.NodeType == XmlNodeType.Text)
						{
							newCmd.Name = reader.Value;
							// Traced on the layout GetQueryDefs writes, with whitespace skipped:
							// the first Read reaches the closing Name tag, the second the opening
							// Sql tag, the third the SQL text.
							reader.Read();
							reader.Read();
							reader.Read();
							newCmd.CommandText = reader.Value;
							if(!SchemaManager.ViewExists(cat, newCmd.Name, newCmd.CommandText))
								cat.Procedures.Append(newCmd.Name, newCmd);
						}
						// This also moves past the SQL text, so that text is never taken for a
						// name. The loop then meets the closing tags and the next Name text.
						reader.Read();
					}
					cn.Close();
				}
				catch(Exception x)
				{
					Console.WriteLine(x.Message);
					return 0;
				}
				return -1;
			}
			else
				return 0;

		}																				

		/// <summary>
		/// Reloads definitions on every call even when some are cached. The .xsd and query files
		/// are written only when DatabaseName is set; otherwise the call still returns -1.
		/// </summary>
		public int ExportSchema()
		{
			if(this._connectBroker == "")
				return 0;					
			else
			{
				try
				{
					_schemaSet = this.GetTableDefs();
					if(this._databaseName != "")
					{
						this.GenerateSchemaFile();
						this.GenerateQueryFile();
					}
					
					return -1;
				}
				catch(Exception x)
				{
					Console.WriteLine(x.Message);
					return 0;
				}
			}
		}

		/// <summary>
		/// Loads definitions only when none are cached, so data written here matches the schema
		/// written by an earlier ExportSchema on the same manager.
		/// </summary>
		public int ExportData()
		{
			if(this._connectBroker == "")
				return 0;					
			else
			{
				try
				{
					if(_schemaSet == null)
						_schemaSet = this.GetTableDefs();
					Debug.Assert( _schemaSet != null, "_schemaSet should be set by here");

					if(this._databaseName != "")
					{
						this.GenerateDataFile();
					}

					return -1;
				}
				catch(Exception x)
				{
					Console.WriteLine(x.Message);
					return 0;
				}
			}
		}

		#region Legacy Code
		/// <summary>
		/// Reads the whole file into a DataSet and takes the first two columns of its first table
		/// as name and SQL. A row that fails is printed with its name and skipped, so the other
		/// rows still import. The connection is closed in finally, and -1 is returned only after
		/// the loop ends.
		/// </summary>
		public static int ImportQueryDefs(string connectBroker, string queryDefFile)
		{
			int returnCode = 0;
			if(queryDefFile != "" && File.Exists(queryDefFile) && connectBroker != "")
			{		
				Catalog cat = null;
				ADODB.Connection cn = null;
				try
				{
					DataSet ds = new DataSet();
					FileStream _xmlStream = new FileStream(queryDefFile, FileMode.Open, FileAccess.Read);
					XmlTextReader reader = new XmlTextReader(_xmlStream);
					reader.DtdProcessing = DtdProcessing.Prohibit;
					ds.ReadXml(reader);
					reader.Close();
					cat = new Catalog();
					cn = new ADODB.Connection();
					cn.Open(connectBroker,"","",0);
					cat.ActiveConnection = cn;
					foreach(DataRow r in ds.Tables[0].Rows)
					{
						ADODB.Command newCmd = new ADODB.Command();
						try
						{
							newCmd.Name = r.ItemArray[0].ToString();
							newCmd.CommandText = r.ItemArray[1].ToString();
							if(!ViewExists(cat, newCmd.Name, newCmd.CommandText))
								cat.Procedures.Append(newCmd.Name, newCmd);
						}
						catch(Exception exc)
						{
							Console.WriteLine(exc.Message+": " +newCmd.Name);
						}
					}
				}
				catch(Exception x)
				{
					Console.WriteLine(x.Message);
					return 0;
				}
				finally
				{
					cat = null;
					if(cn != null)
					{
						cn.Close();
						cn = null;
					}
				}
				returnCode = -1;
			}	
			else
				returnCode = 0;
			return returnCode;
		}
		#endregion		
	}
	#endregion


    #region dataLayer
	/// <summary>
	/// All members are static, so the connection list is shared by every caller in the process.
	/// Entries are added but never removed; closing calls CloseConnection and leaves them in the
	/// list.
	/// </summary>
	public class dataLayer
	{
        /// <summary>
        /// Holds the text of the last command given to the connection-string ExecuteOLEReader. It
        /// is used only in the console message when a new wrapper is appended.
        /// </summary>
        private static string currentQueryName = "";
		private static ArrayList _connectionPool = new ArrayList();

		/// <summary>
		/// The getter adds a wrapper around an unconfigured OleDbConnection when the list is empty,
		/// and always returns the first entry. The setter ignores a connection whose DataSource is
		/// already in the list.
		/// </summary>
		public static OleDbConnection OLEDatabaseConnection
		{
			get
			{
				if(_connectionPool.Count == 0)
					_connectionPool.Add(new Connection(new OleDbConnection()));
				return ((Connection)_connectionPool[0]).ConnectionObject;
			}
			set
			{
				foreach(Object objConnection in _connectionPool) 
				{
					if(((Connection)objConnection).ConnectionObject.DataSource == value.DataSource)
						return;
				}
				_connectionPool.Add(new Connection(value));
			}
		}

		/// <summary>
		/// Closes only the first wrapper whose connection string matches exactly, then returns
		/// true. Returns false when nothing matches.
		/// </summary>
		public static bool CloseDatabaseConnection(string connectionString)
		{
			foreach(Object objConnection in _connectionPool) 
				if(((Connection)objConnection).ConnectionObject.ConnectionString == connectionString) 
			{
				((Connection)objConnection).CloseConnection();
				return true;
			}
			return false;
		}
		
		/// <summary>
		/// Searching starts at index, so a retry in ExecuteOLEReader can skip entries that failed.
		/// When no entry qualifies, a new one is appended and returned, so the result is never
		/// null. Example: the list holds A, which is fetching, and B on another string. Asking for
		/// A's string skips both and appends a third entry.
		/// </summary>
		public static Connection FindOpenConnection(string connectionString, ref int index)
		{
			if(_connectionPool.Count == 0)
				_connectionPool.Add(new Connection(connectionString));
			for (int i = index; i< _connectionPool.Count; i++)
				if(((Connection)_connectionPool[i]).ConnectionObject.ConnectionString == connectionString && ((Connection)_connectionPool[i]).ConnectionObject.State != System.Data.ConnectionState.Fetching)
					return (Connection)_connectionPool[i];
			_connectionPool.Add(new Connection(connectionString));
			Console.WriteLine("Connection opened by: "+currentQueryName);
			return (Connection)_connectionPool[_connectionPool.Count - 1]; 
		}		


		/// <summary>
		/// Only text starting with "qrySelect" yields a reader. Anything else, such as
		/// "qryEraseauditInvoice", runs through ExecuteSQLCommand and returns null with the
		/// affected-row count dropped. Text shorter than nine characters makes Substring throw.
		/// </summary>
		private static OleDbDataReader GetDataSet(Connection activeConnection, OleDbCommand oleDbCmd)
		{
			OleDbDataReader returnReader = null;
			if(oleDbCmd.CommandText.Substring(0,9) != "qrySelect")
			{
				int recordsAffected = activeConnection.ExecuteSQLCommand(oleDbCmd);
				return null;
			}
			returnReader = activeConnection.GetDataSet(oleDbCmd);
			return returnReader;
		}

		/// <summary>
		/// Only InvalidOperationException retries, with indexCount moved one on so the next search
		/// starts one entry further. An OleDbException or any other exception is printed, the loop
		/// ends and null is returned. Callers therefore get null both for non-select commands and
		/// for failures.
		/// </summary>
		public static OleDbDataReader ExecuteOLEReader(string connectionString, OleDbCommand oleDbCmd)
		{
			int indexCount = 0;
			Connection aConnection;
			OleDbDataReader returnReader = null;
			bool redo = false;
			do
			{
				try
				{
					redo = false;
					if(oleDbCmd != null)
						currentQueryName = oleDbCmd.CommandText.ToString();
					aConnection = FindOpenConnection(connectionString, ref indexCount);
					if(aConnection != null)
						returnReader = GetDataSet(aConnection, oleDbCmd);
					return returnReader;
				}
				catch(InvalidOperationException ex)
				{
					indexCount++;
					Console.WriteLine(ex.Message);
					redo = true;
				}
				catch(OleDbException ex)
				{
					if(oleDbCmd != null)
						Console.WriteLine(ex.Message +" From query: "+oleDbCmd.CommandText.ToString());
					else
						Console.WriteLine(ex.Message);
				}
				catch(Exception ex)
				{
					if(oleDbCmd != null)
						Console.WriteLine(ex.Message +" From query: "+oleDbCmd.CommandText.ToString());
					Console.WriteLine(ex.Message);
				}
			}while(redo == true);
			return null;
		}


		/// <summary>
		/// Runs the command on whatever connection it already carries, bypassing the list.
		/// Exceptions are printed and then thrown again to the caller.
		/// </summary>
		public static OleDbDataReader ExecuteOLEReader(OleDbCommand oleDbCmd)
		{
			int indexCount = 0;
			OleDbDataReader returnReader = null;
			try
			{

				if(oleDbCmd != null)
					returnReader = GetDataSet(oleDbCmd);
				return returnReader;
			}
			catch(InvalidOperationException ex)
			{
				indexCount++;
				Console.WriteLine(ex.Message);
				throw ex;
			}
			catch(OleDbException ex)
			{
				if(oleDbCmd != null)
					Console.WriteLine(ex.Message +" From query: "+oleDbCmd.CommandText.ToString());
				else
					Console.WriteLine(ex.Message);
				throw ex;
			}
			catch(Exception ex)
			{
				if(oleDbCmd != null)
					Console.WriteLine(ex.Message +" From query: "+oleDbCmd.CommandText.ToString());
				Console.WriteLine(ex.Message);
				throw ex;
			}			
		}
		
		
		/// <summary>
		/// Follows the same "qrySelect" rule as the other overload but executes on the command
		/// itself, so its Connection must already be set and open.
		/// </summary>
		private static OleDbDataReader GetDataSet(OleDbCommand oleDbCmd)
		{
			OleDbDataReader returnReader = null;
			if(oleDbCmd.CommandText.Substring(0,9) != "qrySelect")
			{
				int recordsAffected = oleDbCmd.ExecuteNonQuery();
				return null;
			}
			returnReader = oleDbCmd.ExecuteReader();
			return returnReader;
		}

		/// <summary>
		/// Returns true when any listed wrapper has this exact connection string, open or closed.
		/// Since entries stay in the list, a string that has been used keeps returning true.
		/// </summary>
		public static bool dbLocked(string connectionString)
		{
			foreach(Object objConnection in _connectionPool) 
				if(((Connection)objConnection).ConnectionObject.ConnectionString == connectionString) 
				return true;
			return false;
		}

		/// <summary>
		/// The new command has no connection of its own; the list-based overload chooses one by
		/// connection string.
		/// </summary>
		public static OleDbDataReader ExecuteOLEReader(string connectionString, string sQueryString, System.Data.CommandType objCommandType)
		{
			OleDbCommand oleDbCmd = new OleDbCommand(sQueryString);
			oleDbCmd.CommandText = sQueryString;
			oleDbCmd.CommandType = objCommandType;
			return ExecuteOLEReader(connectionString, oleDbCmd);
		}
		
		/// <summary>
		/// Runs the commands in array order. Returned readers are discarded, and ExecuteOLEReader
		/// catches every exception, so a failing command does not stop the later ones.
		/// </summary>
		public static void BatchOleExecute(string connectionString, OleDbCommand[] oleCommandBatch)
		{	
			foreach(OleDbCommand batchCommand in oleCommandBatch)
					ExecuteOLEReader(connectionString, batchCommand);
		}

		public static void ReleaseConnections()
		{
			foreach(Object objConnection in _connectionPool) 
					((Connection)objConnection).CloseConnection();
		}
		/// <summary>
		/// Matches on the wrapper's own ConnectionString rather than its OleDbConnection's, as the
		/// other lookups do, and closes every match.
		/// </summary>
		public static void ReleaseConnections(string connectString)
		{

			foreach(Object objConnection in _connectionPool) 
				if(((Connection)objConnection).ConnectionString == connectString) 
				((Connection)objConnection).CloseConnection();
		}
		
		
		/// <summary>
		/// Builds columns from the reader's schema table, one per row with its name and .NET type,
		/// adds the table to objDSet and copies each record value by value. With a null objDSet the
		/// reader is still advanced through its results and null is returned.
		/// </summary>
		private static DataSet ReturnDataSet(OleDbDataReader objDRead, DataSet objDSet)
		{
			
			DataTable schemaTable = objDRead.GetSchemaTable();
			DataTable newTable = new DataTable();

			do
			{			
				if(objDSet != null)
				{
					for(int i=0;i<schemaTable.Rows.Count;i++)
					{
						DataRow row = schemaTable.Rows[i];
						string colName = (string)row["ColumnName"];
						DataColumn col = new DataColumn(colName, (Type)row["DataType"]);		
						// Add column
						newTable.Columns.Add(col);
					}

					objDSet.Tables.Add(newTable);
					
					while( objDRead.Read() )
					{
						DataRow row2 = newTable.NewRow();
						for(int j = 0; j < objDRead.FieldCount; j++)
							row2[j] = objDRead.GetValue(j);
						newTable.Rows.Add(row2);
					}
				}
			} while(objDRead.NextResult());
			return objDSet;
		}
		

		public static void CreateNewDatabase(string newFile, string oldFile, string schemaFile, string defaultDataFile, string queryDefFile)
		{
			/*
			 * $Description 
			 * Create a new database and populate it with data from the given locations.
			 */
			CheckFileExists(schemaFile);
			// A missing file raises FileNotFoundException naming it before any database work
			// starts.
			CheckFileExists(defaultDataFile);
			CheckFileExists(queryDefFile);


			try
			{
				// When newFile equals a non-empty oldFile, an empty old file is passed instead.
				// For example "a.dat" and "a.dat" pass "". Any failure is rethrown as a plain
				// Exception carrying only the message.
				if(newFile != oldFile || oldFile == "")
					Catalogue.CreateDatabase(newFile, oldFile, false, schemaFile, defaultDataFile, queryDefFile);
				else
					Catalogue.CreateDatabase(newFile,"", false, schemaFile, defaultDataFile, queryDefFile);
			}
				catch(Exception x)
				{
					throw new Exception(x.Message);
				}
		}

		/// <summary>
		/// The file name goes into the exception so the caller can report which file was missing.
		/// </summary>
		private static void CheckFileExists(string fileName)
		{
			if (!File.Exists(fileName))
				throw new FileNotFoundException("A necessary file was not found;", fileName); 		
		}

		/// <summary>
		/// destDir is joined to names by plain concatenation, so it needs a trailing separator. An
		/// existing destination is deleted only when overwrite is true. The export writes three
		/// temporary files, CreateNewDatabase builds the new file from them, and then they are
		/// deleted.
		/// </summary>
		public static void ExportDatabase(string sourceFile, string destDir, string destinationFile, bool overwrite)
		{
			if(File.Exists(destDir + destinationFile))
				if(overwrite)
					File.Delete(destDir + destinationFile);
				else
					throw new Exception("Cannot overwrite an existing file");
		
			// A name shorter than four characters gets ".dat". The last four characters are then
			// stripped for the base name: "Books.dat" gives "Books", and "ab" becomes "ab.dat" and
			// then "ab".
			if(destinationFile.Length < 4)
				destinationFile += ".dat";

			string databaseName = destinationFile.Substring(0, destinationFile.Length - 4);
			SchemaManager mgr = new SchemaManager(GLOBALS.DBProvider + "'" + sourceFile + "'");
			mgr.OutputDirectory = destDir;
			mgr.DatabaseName = databaseName;
			// The return codes of both exports are ignored. A failed export shows up as
			// FileNotFoundException from CreateNewDatabase when a file it needs is missing.
			mgr.ExportSchema();
			mgr.ExportData();
            

			string schemaFile = destDir + databaseName + ".xsd";
			string dataFile = destDir + databaseName + ".xml";
			string queryFile = destDir + databaseName + "_qry.xml";
			CreateNewDatabase(destDir + destinationFile,"", schemaFile, dataFile, queryFile);
			File.Delete(schemaFile);
			File.Delete(dataFile);
			File.Delete(queryFile);
		}
	}
	#endregion

    #region DataPaths
	/// <summary>
	/// Builds default file paths under a folder named after Application.CompanyName: Defaults.XML
	/// and Common.XML in the machine-wide application data folder, Financials.XML in the user's
	/// local one. The folders are neither created nor checked. The setters replace any path.
	/// </summary>
	public class DataPaths
	{
		public DataPaths(){
        #region SET_PATHS
            #region SET_LOCAL_VAR
            const string kDefaults = "Defaults.XML";
            const string fCommon = "Common.XML";
            const string fsFinancial = "Financials.XML";
            #endregion SET_LOCAL_VAR

            string machineFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData); 
            string userFolder = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);  
            // Inserting at Length appends. With company "Example", "C:\ProgramData" becomes
            // "C:\ProgramData\Example\".
            machineFolder = machineFolder.Insert(machineFolder.Length,"\\");
            machineFolder = machineFolder.Insert(machineFolder.Length, Application.CompanyName);
            machineFolder = machineFolder.Insert(machineFolder.Length,"\\");
            
            userFolder = userFolder.Insert(userFolder.Length,"\\");
            userFolder = userFolder.Insert(userFolder.Length, Application.CompanyName);
            userFolder = userFolder.Insert(userFolder.Length,"\\");
            pDefaultsPath = machineFolder.Insert(machineFolder.Length,kDefaults);
            pMachineConfigurationPath = machineFolder.Insert(machineFolder.Length,fCommon);
            pUserConfigurationPath = userFolder.Insert(userFolder.Length,fsFinancial);
            #endregion SET_PATHS
		}

        public string DefaultsPath
        {
            get{ return pDefaultsPath;}
            set{ pDefaultsPath = value;}
        }

        public string MachineConfigurationPath
        {
        	get{ return pMachineConfigurationPath;}
        	set{ pMachineConfigurationPath = value;}
        }

        public string UserConfigurationPath
        {
        	get{ return pUserConfigurationPath;}
        	set{ pUserConfigurationPath = value;}
        }

		#region TYPES
		/// <summary>
		/// Backing fields for the three paths, set only by the constructor and the setters.
		/// </summary>
		private string pDefaultsPath, pMachineConfigurationPath, pUserConfigurationPath;

		#endregion 
		
	}
	#endregion
	
    #region EraseTransactions
	/// <summary>
	/// $Description Class for clearing the transactions level of data allowing the
	/// $Description specific history of the company to be removed entirely.
	/// </summary>
	public class EraseTransactions
	{
		/// <summary>
		/// Constructor
		/// </summary>
		public EraseTransactions()
		{
		}
		
		/// <summary>
		/// Names of stored queries in the order they run, each executed by name as a
		/// StoredProcedure command. Two names end in ".sql" and are passed through unchanged. None
		/// starts with "qrySelect", so each runs through the non-query path.
		/// </summary>
		public ArrayList GetEraseQueries()
		{
			ArrayList returnValue = new ArrayList();
			returnValue.Add("qryEraseauditInvoice");
			returnValue.Add("qryEraseauditLedger");
			returnValue.Add("qryEraseauditTrail");
			returnValue.Add("qryErasetblInvoice");
			returnValue.Add("qryErasetblInvoiceLine");
			returnValue.Add("qryErasetblInvoiceNarrative");
			returnValue.Add("qryErasetblJournalNArrative");
			returnValue.Add("qryErasetblNominalLedger");
			returnValue.Add("qryErasetblPeriodEnd");
			returnValue.Add("qryErasetblQuote");
			returnValue.Add("qryErasetblQuoteDetail");
			returnValue.Add("qryErasetblQuoteHeader");
			returnValue.Add("qryErasetblQuoteLine");
			returnValue.Add("qryErasetblReceiptNarrative");
			returnValue.Add("qryErasetblReceipts");
			returnValue.Add("qryErasetblRemittance");
			returnValue.Add("qryErasetblRemittanceNarrative");
			returnValue.Add("qryErasetblSalesDetail");
			returnValue.Add("qryErasetblSalesHeader");
			returnValue.Add("qryErasetblVATTrans");
			returnValue.Add("qryErasetblBalances");
			returnValue.Add("qryErasetblRules");
			returnValue.Add("qryErasetblBankAccount");
			returnValue.Add("qryErasetblBinStock");
			returnValue.Add("qryErasetblStockTrans");
			returnValue.Add("qryEraseStockLevels");
			returnValue.Add("qryErasetblPeriod");
			returnValue.Add("qryUpdateResetPeriods");
			returnValue.Add("qryEraseauditStock");
			returnValue.Add("qryEraserefconfig.sql");
			returnValue.Add("qryEraseBalances.sql");
		
			return returnValue;
		}

		/// <summary>
		/// Builds one StoredProcedure command per name and hands the array to BatchOleExecute.
		/// Failures there are printed rather than thrown, so a failed erase step does not stop the
		/// later ones and the caller is not told.
		/// </summary>
		public void EraseDatabaseTransactions(string sdbConnect)
		{
			int commandCount = 0;
			int i = 0;
			ArrayList eraseSqlStrings = null;
			OleDbCommand[] cmdArray;
			OleDbCommand eraseCommand = new OleDbCommand();
			eraseSqlStrings = GetEraseQueries();
			cmdArray = new OleDbCommand[eraseSqlStrings.Count];
			if(eraseSqlStrings != null)
			{
				for( ; commandCount < eraseSqlStrings.Count; commandCount ++)
				{
					eraseCommand = new OleDbCommand();
					eraseCommand.CommandType = System.Data.CommandType.StoredProcedure;
					eraseCommand.CommandText = (string)eraseSqlStrings[commandCount];
					cmdArray[i] = new OleDbCommand();
					cmdArray[i] = eraseCommand;
					i++;
				}
				dataLayer.BatchOleExecute(sdbConnect, cmdArray);
			}
		}
	}
	#endregion
	
    #region TableOperations
	/// <summary>
	/// Static helpers that send DDL through dataLayer's connection list, or read the ADOX catalog
	/// over a separate connection.
	/// </summary>
	public class TableOperations
	{
		public TableOperations()
		{
		}

		/// <summary>
		/// Removes any "]" so the name cannot close the bracket early, then wraps it: "a]b" gives
		/// "[ab]", and null gives "[]".
		/// </summary>
		private static string BracketName(string name)
		{
			return "[" + (name == null ? "" : name.Replace("]", "")) + "]";
		}

		/// <summary>
		/// The text starts with "DROP", not "qrySelect", so it runs as a non-query and dr stays
		/// null. ExecuteOLEReader already catches and prints errors, so this catch sees only
		/// failures outside that call.
		/// </summary>
		public static void DropTable(string connectString, string sTableName)
		{
			System.Data.OleDb.OleDbDataReader dr = null;
			System.Data.OleDb.OleDbCommand cmdDB = new System.Data.OleDb.OleDbCommand();
			cmdDB.CommandType = System.Data.CommandType.Text;

			try	
			{		
				cmdDB.CommandText = "DROP TABLE " + BracketName(sTableName);
				dr = dataLayer.ExecuteOLEReader(connectString, cmdDB);
			}
			catch(Exception x)
			{
				Console.WriteLine(x.Message);
				if((dr != null) && (dr.IsClosed == false))
					dr.Close();
			}
		}

		/// <summary>
		/// SELECT ... INTO creates the destination table from the source's columns and copies its
		/// rows in one statement.
		/// </summary>
		public static void CopyTable(string connectString, string sSourceTable, string sDestTable)
		{
			System.Data.OleDb.OleDbDataReader dr = null;
			System.Data.OleDb.OleDbCommand cmdDB = new System.Data.OleDb.OleDbCommand();
			cmdDB.CommandType = System.Data.CommandType.Text;

			try	
			{		
				cmdDB.CommandText = "SELECT * INTO " + BracketName(sDestTable) + " FROM " + BracketName(sSourceTable);
				dr = dataLayer.ExecuteOLEReader(connectString, cmdDB);
			}
			catch(Exception x)
			{
				Console.WriteLine(x.Message);
				if((dr != null) && (dr.IsClosed == false))
					dr.Close();
			}
		}

        /// <summary>
        /// Opens its own ADODB connection with ";" appended to the string, compares every catalog
        /// table name ignoring case, then closes it. Exceptions from opening the connection are not
        /// caught and reach the caller.
        /// </summary>
        public static bool TableExists(string connectionString, string Table)
        {
            Catalog cat = new Catalog();

            bool tableFound = false;
            ADODB.Connection cn = new ADODB.Connection();
            cn.Open(connectionString + ";", "", "", -1);
            cat.ActiveConnection = cn;
            foreach (ADOX.Table t in cat.Tables)
            {
                if (t.Name.ToUpper() == Table.ToUpper())
                    tableFound = true;
            }
            ((ADODB.Connection)cat.ActiveConnection).Close();
            cat = null;


            return tableFound;
        }

	}
	#endregion
}
