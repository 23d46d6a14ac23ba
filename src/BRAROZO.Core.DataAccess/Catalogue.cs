using System;
using System.Collections;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;

using ADODB;
using ADOX;
using BRAROZO.SME.Financials.CustomExceptions;

namespace BRAROZO.Core.DataAccess
	{
	/// <summary>
	/// Summary description for Catalogue.
	/// </summary>
	public class Catalogue
		{
		/// <summary>
		/// The lookup table is built lazily on the first call and stored in SharedStore, so every
		/// later call reuses it.
		/// </summary>
		private static ADOX.DataTypeEnum GetDBType(Type dataType)
			{
			//Define the data type mappings
			if(SharedStore.SharedEntries == null)
				{
				// The number given to each type name is only an index into the switch below, so
				// the two lists must stay in step.
				Hashtable mappings = new Hashtable(32, 0.5F);
				mappings.Add("System.Boolean", 0);
				mappings.Add("System.Byte", 1);
				mappings.Add("System.Char", 2);
				mappings.Add("System.DateTime", 3);
				mappings.Add("System.Decimal", 4);
				mappings.Add("System.Double", 5);
				mappings.Add("System.Int16", 6);
				mappings.Add("System.Int32", 7);
				mappings.Add("System.Int64", 8);
				mappings.Add("System.SByte", 9);
				mappings.Add("System.Single", 10);
				mappings.Add("System.String", 11);
				mappings.Add("System.TimeSpan", 12);
				mappings.Add("System.UInt16", 13);
				mappings.Add("System.UInt32", 14);
				mappings.Add("System.UInt64", 15);
				SharedStore.SharedEntries = mappings;
				}
			//Return the default if the typeString is not found
			ADOX.DataTypeEnum dbType = ADOX.DataTypeEnum.adVarWChar;
			//Get the type string from the hashtable
			string typeString = dataType.ToString();
			// The key is the full type name, for example "System.Int32", which maps to 7 and then
			// to adInteger.
			object enumValue = typeString;
			if(typeString != null)
				if((enumValue = SharedStore.SharedEntries[enumValue]) != null)
					switch((int)enumValue)
					{
						// Any type not in the table, such as byte arrays or Guid, falls through to
						// adVarWChar.
						case 0:	dbType = ADOX.DataTypeEnum.adBoolean; break;
						case 1:	dbType = ADOX.DataTypeEnum.adChar; break;
						case 2:	dbType = ADOX.DataTypeEnum.adChar; break;
						case 3:	dbType = ADOX.DataTypeEnum.adDate; break;
						case 4:	dbType = ADOX.DataTypeEnum.adCurrency; break;
						case 5:	dbType = ADOX.DataTypeEnum.adDouble; break;
						case 6:	dbType = ADOX.DataTypeEnum.adSmallInt; break;
						case 7:	dbType = ADOX.DataTypeEnum.adInteger; break;
						case 8:	dbType = ADOX.DataTypeEnum.adBigInt; break;
						case 9:	dbType = ADOX.DataTypeEnum.adSingle; break;
						// Both Single and SByte map to adSingle, and Byte and Char both map to
						// adChar.
						case 10: dbType = ADOX.DataTypeEnum.adSingle; break;
						case 11: dbType = ADOX.DataTypeEnum.adVarWChar; break;
						case 12: dbType = ADOX.DataTypeEnum.adDBTime; break;
						case 13: dbType = ADOX.DataTypeEnum.adUnsignedSmallInt; break;
						case 14: dbType = ADOX.DataTypeEnum.adUnsignedInt; break;
						case 15: dbType = ADOX.DataTypeEnum.adUnsignedBigInt; break;
					}
			return dbType;
			}
		/// <summary>
		/// Checks if a table currently exists
		/// </summary>
		/// <param name="cat">Catalogue object being worked on</param>
		/// <param name="table">Table name</param>
		/// <returns>True if the table exists, false if it doesnt</returns>
		private static bool TableExists(ADOX.Catalog cat, string table)
			{
			// Table name match ignores case.
			foreach(ADOX.Table tbl in cat.Tables)
				if(tbl.Name.ToUpper() == table.ToUpper()) return true;
			return false;
			}
		/// <summary>
		/// Checks if a column exists against a given table
		/// </summary>
		/// <param name="table">Table to check</param>
		/// <param name="column">Column to check</param>
		/// <returns>True if the column exists on the table, false otherwise</returns>
		private static bool ColumnExists(ADOX.Table table, string column)
			{
			// Column name match ignores case.
			foreach(ADOX.Column col in table.Columns)
				if(col.Name.ToUpper() == column.ToUpper()) return true;
			return false;
			}

		private static bool IndexExists(ADOX.Table table, string index)
			{
			// Unlike the table and column checks, this match is case-sensitive.
			foreach(ADOX.Index idx in table.Indexes)
				if(idx.Name == index) return true;
			return false;
			}
		/// <summary>
		/// Checks if a primary key exists on the given table
		/// </summary>
		/// <param name="table">Table to check</param>
		/// <param name="keyName">Primary key to check</param>
		/// <returns>True if the key exists</returns>
		private static bool PrimaryKeyExists(ADOX.Table table, string keyName)
			{
			// Returns true if the column is in any key on the table, not only the primary key, and
			// the keyName argument is compared with column names.
			foreach(ADOX.Key key in table.Keys)
				{
				foreach(ADOX.Column col in key.Columns)
					if(col.Name == keyName) return true;
				}
			return false;
			}
		/// <summary>
		/// Checks if a foreign key exists on the given column
		/// </summary>
		/// <param name="table">Table tp check</param>
		/// <param name="keyName">Key name to check</param>
		/// <returns>True if the key exists</returns>
		private static bool ForeignKeyExists(ADOX.Table table, string keyName)
			{
			// Matches on key name; foreign keys are named parent table plus child table.
			foreach(ADOX.Key key in table.Keys)
				if(key.Name == keyName) return true;
			return false;
			}
		/// <summary>
		/// Checks to see if the relationship indicated to should use cascade delete
		/// </summary>
		/// <param name="relationship">Parent table name + Child table name = Relationship identifier</param>
		/// <returns>True if this relationship should cascade delete</returns>
		private static bool CascadeDelete(string relationship)
			{ 
			// The relationship identifier is the parent table name followed by the child table
			// name, with no separator.
			bool cascadeDelete = true;
			//Cascade delete is defaulted to true, this section
			//does not allow cascade delete on the special case where an
			//employee has been deleted but outstanding tasks and documents exist
			switch(relationship)
				{
				case "EMPDocuments": cascadeDelete = false; break;
				case "EMPTasks": cascadeDelete = false; break;
				}
			return cascadeDelete;
			}
		/// <summary>
		/// Parses xml into a dataset passed
		/// </summary>
		/// <param name="ds">DataSet that needs defining</param>
		/// <param name="schemaFile">XML file to get schema from</param>
		public static void LoadXmlSchema(ref DataSet ds, string schemaFile)
			{
			//Create the dataset from the schema xml given
			StreamReader schemaReader = new StreamReader(schemaFile);
			ds.ReadXmlSchema(schemaReader);
			schemaReader.Close();
			}
		/// <summary>
		/// Parses xml into a dataset passed
		/// </summary>
		public static void LoadXml(ref DataSet ds, string dataFile)
			{
			StreamReader dataReader = new StreamReader(dataFile);
			ds.ReadXml(dataReader);
			dataReader.Close();
			}
		/// <summary>
		/// Creates all missing tables, columns and primark keys
		/// </summary>
		/// <param name="dsNew">Dataset to be scanned for tables</param>
		/// <param name="cat">Catalogue object to be worked on</param>
		private static void CreateTables(ref DataSet dsNew, ref ADOX.Catalog cat)
			{
			//Create any missing tables
			foreach(DataTable dtTable in dsNew.Tables)
				{
				// Brackets are removed so that the name can be compared with, and used as, a plain
				// catalogue table name.
				string tableName = dtTable.TableName.Replace("[", "").Replace("]", "");
				//Add the table if it doesnt exist
				if(! TableExists(cat, tableName))
					{
					ADOX.Table tbl = new ADOX.Table();
					tbl.Name = tableName;
					cat.Tables.Append(tbl);
					}
				//Scan through the dataset passed for columns and add any not existing
				foreach(DataColumn col in dtTable.Columns)
					if(! ColumnExists(cat.Tables[tableName], col.ColumnName.Replace(".", "__")))
						{
						ADOX.Column column = new ADOX.Column();
						// Dots are replaced with "__" in the new column name, as in the existence
						// check above.
						column.Name = col.ColumnName.Replace(".", "__");
						column.Type = GetDBType(col.DataType);
						if(col.MaxLength != -1)
							{
							// Strings longer than 255 characters become memo columns
							// (adLongVarWChar).
							if(column.Type == ADOX.DataTypeEnum.adVarWChar && col.MaxLength > 255)
								column.Type = ADOX.DataTypeEnum.adLongVarWChar;
							// Example: a string column with MaxLength 500 becomes adLongVarWChar
							// with DefinedSize 500.
							column.DefinedSize = col.MaxLength;
							}
						// The ParentCatalog must be set before the provider-specific Properties
						// below can be read.
						column.ParentCatalog = cat;
						//Cope with autoincrement
						if(col.AutoIncrement)
							column.Properties["Autoincrement"].Value =true;
						// Boolean columns are never made nullable.
						if (col.AllowDBNull && col.DataType!= System.Type.GetType("System.Boolean"))
							column.Properties["Nullable"].Value = true;
						// The table lookup uses the unbracketed name that the table was created
						// under.
						cat.Tables[tableName].Columns.Append(column, column.Type, column.DefinedSize);
						column = null;
						}
				// Type.Missing is passed for the unused Column argument of Keys.Append.
				object objMissing = Type.Missing;
				//Create the primary key if it does not exist
				if(dtTable.PrimaryKey.Length > 0)
					{
					// A key is appended only when at least one of its columns is not yet in any
					// key.
					bool createKey = false;
					//Create a composite key if required
					ADOX.Key pk = new ADOX.Key();
					// The primary key name is "Pk" followed by the table name.
					pk.Name = "Pk" + tableName;
					pk.Type = ADOX.KeyTypeEnum.adKeyPrimary;
					foreach(DataColumn pkColumn in dtTable.PrimaryKey)
						if(!PrimaryKeyExists(cat.Tables[tableName], pkColumn.ColumnName))
							{
							pk.Columns.Append(pkColumn.ColumnName, GetDBType(pkColumn.DataType), 0);
							createKey = true;
							}
						//Append the primary key if it does not exist and has been created
						if(createKey)
							{
							try
								{
								// Any failure here, such as a primary key that already exists, is
								// ignored.
								cat.Tables[tableName].Keys.Append(pk, ADOX.KeyTypeEnum.adKeyPrimary, objMissing, "", "");
								}
							catch{}
							}
					}
					//Automatically add a unique index if EmpID exists on any tables
				else
					if(ColumnExists(cat.Tables[tableName], "EmpID") && (!IndexExists(cat.Tables[tableName], "EmpID")))
						cat.Tables[tableName].Indexes.Append("EmpID", "EmpID");
				// Yields the rest of the time slice between tables during a long upgrade.
				Thread.Sleep(0);
				}
			//Scan through the dataset for relationships
			foreach(DataTable dtTable in dsNew.Tables)
				foreach(DataRelation rel in dtTable.ParentRelations)
					//Enumerate though all parent columns and child columns to determine
					//relationship and create the foreign key
					//NB DataRelation.ChildColumns and DataRelation.ParentColumns is an
					//array of columns - for individual relations (which is all I am coding
					//for), only the first column is important
				foreach(DataColumn parentColumn in rel.ParentColumns)
					foreach(DataColumn childColumn in rel.ChildColumns)
					if(! ForeignKeyExists(cat.Tables[dtTable.TableName.Replace("[", "").Replace("]", "")], rel.ParentTable.TableName + rel.ChildTable.TableName))
						try
							{
							// A foreign key is added only when none exists with the
							// parent-plus-child name; failures are ignored, so an upgrade carries
							// on when a relation cannot be created.
							CreateForeignKey(cat.Tables[dtTable.TableName.Replace("[", "").Replace("]", "")], rel.ParentTable.TableName, parentColumn.ColumnName, rel.ChildTable.TableName, childColumn.ColumnName, GetDBType(parentColumn.DataType));
							}
						catch{}
			}
		/// <summary>
		/// Creates a foreign key on the given table
		/// </summary>
		/// <param name="table">Catalogue table</param>
		/// <param name="parentTable">Parent table name</param>
		/// <param name="parentColumn">Parent column name</param>
		/// <param name="childTable">Child table name</param>
		/// <param name="childColumn">Child column name</param>
		private static void CreateForeignKey(ADOX.Table table, string parentTable, string parentColumn, string childTable, string childColumn, ADOX.DataTypeEnum childType)
			{
			//Create the foreign key
			ADOX.Key fk = new ADOX.Key();
			// This name must match what ForeignKeyExists looks for in CreateTables.
			fk.Name = parentTable + childTable;
			fk.Type = ADOX.KeyTypeEnum.adKeyForeign;
			fk.RelatedTable = parentTable;
			fk.Columns.Append(childColumn, childType, 0);
			fk.Columns[childColumn].RelatedColumn = parentColumn;
			//Enable cascade delete if this relationship requires it
			if(CascadeDelete(parentTable+childTable))
				fk.DeleteRule = ADOX.RuleEnum.adRICascade;
			//Enable cascade update on all relationships
			fk.UpdateRule = ADOX.RuleEnum.adRICascade;
			//Create the key;
			object missingObj = Missing.Value;
			// Because fk is a Key object, its own Type of adKeyForeign is the one that applies.
			table.Keys.Append(fk, ADOX.KeyTypeEnum.adKeyPrimary, missingObj, "", "");
			}
		/// <summary>
		/// Looks at all data tables defined in the dataset
		/// Adds all tables and columns defined in the data set
		/// and that are not currently defined in the database passed
		/// The database is closed after the tables are created
		/// </summary>
		/// <param name="dsNew">Contains the tables and columns to be defined</param>
		/// <param name="filepath">Database filepath</param>
		public static void CreateTables(ref DataSet dsNew, string filepath)
			{
			//Open the database as a catalogue
			ADOX.Catalog cat = new ADOX.Catalog();
			//Create the database connect string
			string connStr = string.Format("{0}{1};", GLOBALS.DBProvider, filepath);
			//Open the database
			if (!File.Exists(filepath))
				{
				// Checked after the connection string is built but before anything is opened.
				throw new FileNotFoundException("Catalogue file not found");
				}
			ADODB.Connection conn = new ADODB.Connection();
			// Opens with the database password in the connection string.
			conn.Open(connStr + ";" + GLOBALS.DBPasswordString, "", "", -1);
			cat.ActiveConnection = conn;
			//Create the tables
			CreateTables(ref dsNew, ref cat);
			//Important - close the connection so that further processing can take place
			((ADODB.Connection)cat.ActiveConnection).Close();
			//Destroy the catalog object
			cat = null;
			}
		/// <summary>
		/// Opens the database passed and imports all query definitions
		/// from the xml file given
		/// The database is closed after the queries are imported
		/// </summary>
		/// <param name="filepath">Database filepath</param>
		/// <param name="queryDefs">an Xml file that defines all the queries in sql to be added</param>
		public static void ImportQueries(string filepath, string queryDefs)
			{
			// The catalogue connection stays open while ImportQueryDefs runs on its own connection
			// string.
			ADOX.Catalog cat = new ADOX.CatalogClass();
			//Create the database connect string
			string connStr = string.Format("{0}{1};", GLOBALS.DBProvider, filepath);
			//Open the database
			if (!File.Exists(filepath))
			{
				throw new FileNotFoundException("Catalogue file not found");
			}
			ADODB.Connection conn = new ADODB.ConnectionClass();
			connStr = connStr + ";" + GLOBALS.DBPasswordString;
			conn.Open(connStr, "", "", -1);
			cat.ActiveConnection = conn;
			//Update all queries from the definition given
			SchemaManager.ImportQueryDefs(connStr, queryDefs);
			//Important - close the connection so that further processing can take place
			((ADODB.Connection)cat.ActiveConnection).Close();
			//Destroy the catalog object
			cat = null;

			}
		/// <summary>
		/// Creates a database using ADOX
		/// </summary>
		/// <param name="filepath">file path for new database</param>
		/// <param name="currentDatabase">current active file to check for running database</param>
		/// <param name="overwrite">overwrite the database specified in the structure (dangerous!!)</param>
		/// <param name="schemaFile">the schema xml file</param>
		/// <param name="dataFile">the xml data file</param>
		/// <param name="queryDefs">an Xml file that defines all the queries in sql to be added</param>
		public static void CreateDatabase(string filepath, string currentDatabase, bool overwrite, string schemaFile, string dataFile, string queryDefs)
			{
			//Create an xml dataset
			DataSet dsNew = new DataSet();
			// Records whether the file was created in this run; it is passed on to the data load.
			bool dbNew = false;
			//Create the database connect string
			string connStr = string.Format("{0}{1};", GLOBALS.DBProvider, filepath);
			//Check if the database files exist
			if(! File.Exists(schemaFile) || ! File.Exists(dataFile)) throw new FileNotFoundException("Schema or data files not found");
			//Load the schema and data xml
			LoadXmlSchema(ref dsNew, schemaFile);
			// The data must be loaded after the schema, so that the rows take the schema's types
			// and keys.
			LoadXml(ref dsNew, dataFile);
			//Create the catalog object
			ADOX.Catalog cat = new ADOX.Catalog();
			try
				{
				//Create the database
				if(! File.Exists(filepath))
					{
					//Create the database specified by the structure file
					cat.Create(connStr);
					dbNew = true;
					}
				else if(! overwrite)
					{
					//Database already exists, open it and create
					//any missing tables
					ADODB.Connection conn1 = new ADODB.Connection();
					// The password is only added to the string for an existing file; a newly
					// created database is made from the string without it.
					connStr = connStr + ";" + GLOBALS.DBPasswordString;
					conn1.Open(connStr, "", "", -1);
					cat.ActiveConnection = conn1;
					dbNew = false;
					}
				else //We are overwriting the database specified - create it
					{
					// Plain string compare, so a path written another way or in different case can
					// get past this check.
					if(currentDatabase == filepath)
						throw new Exception("Cannot overwrite currently active database");
					else
						File.Delete(filepath);
					cat.Create(connStr);
					dbNew = true;
					}
				//Create all tables from the passed dataset
				CreateTables(ref dsNew, ref cat);
				}
			catch(Exception exc)
				{
				// Rethrowing this way resets the stack trace.
				throw exc;
				}

			//Important - close the connection so that further processing can take place
			((ADODB.Connection)cat.ActiveConnection).Close();
			//Load the database xml
			LoadDatabaseData(filepath, dbNew, dsNew);
			//Update all queries from the definition given
			SchemaManager.ImportQueryDefs(connStr, queryDefs);
			//Destroy the catalog object
			cat = null;
			}
		/// <summary>
		/// Retrieves a list of databases currently defined in the extranet database
		/// </summary>
		/// <param name="centralDBPath">file path for the extranet database</param>
		/// <returns>an array list of file paths for all databases currently defined in the extranet</returns>
		public static ArrayList GetFileList(string centralDBPath)
		{
			//Get a list of files in the central database
			ArrayList fileList = new ArrayList();
			//Open db connection
			OleDbConnection connection = new OleDbConnection();
			try
			{
				//Create the connect string
				System.Text.StringBuilder sb = new System.Text.StringBuilder(GLOBALS.DBProvider);
				// The folder path and file name are joined directly, so centralDBPath must end
				// with a separator.
				sb.Insert(sb.Length, centralDBPath);
				sb.Insert(sb.Length, GLOBALS.CentralDB);
				sb.Insert(sb.Length, "");
				sb.Insert(sb.Length, ";");	
				sb.Insert(sb.Length, GLOBALS.DBPasswordString);
				connection = new OleDbConnection(sb.ToString());
				//Get the file list
				OleDbCommand oleDbCmd = new OleDbCommand();
				oleDbCmd.Connection = connection;
				oleDbCmd.CommandType = CommandType.Text;
				oleDbCmd.CommandText = "Select FilePath from CompanyDetails";
				connection.Open();
				//Loop through the results and add each file path to the list
				OleDbDataReader dRead = oleDbCmd.ExecuteReader();
				while (dRead.Read()) fileList.Add(dRead.GetString(0).ToUpper());
				connection.Close();
			}
			catch(Exception exc)
			{
				connection.Close();
				throw exc;
			}
			finally
			{
				//Destroy the connection
				connection = null;
			}
			return fileList;
		}
		/// <summary>
		/// Retrieves the schema for the database passed
		/// </summary>
		/// <param name="filepath">database filepath</param>
		/// <returns>schema of the database as an ADO.Net datatable</returns>
		private static DataTable GetDatabaseSchema(string filepath)
			{
			// Lists only user tables (type "TABLE"); the connection is closed before returning.
			string connStr = GLOBALS.DBProvider + filepath + ";" + GLOBALS.DBPasswordString;
			OleDbConnection conn = new OleDbConnection(connStr);
			conn.Open();
			DataTable dtSchema = conn.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, new Object[] {null, null, null, "TABLE"});
			conn.Close();
			return dtSchema;
			}
		/// <summary>
		/// Determines if a table can be updated outside of a new database creation
		/// </summary>
		/// <param name="dbNew">Is the database new?</param>
		/// <param name="tableName">Table to check for update</param>
		/// <returns>True if the table can be updated - false otherwise</returns>
		private static bool AllowUpdate(bool dbNew, string tableName)
			{
				// Always returns true, so every table is loaded whatever dbNew or tableName are.
				return(true);
			}
		/// <summary>
		/// Checks to see if the datatable passed can be merged into another one.
		/// This avoid the execution of the Merge.
		/// </summary>
		/// <param name="dtOriginal">DataTable to be merged into.</param>
		/// <param name="dtToMerge">DataTable to merge into another.</param>
		/// <returns>True if they can be merged, false otherwise.</returns>
		private static bool CanMerge(DataTable dtOriginal, DataTable dtToMerge)
			{
			bool canMerge = false;
			try
				{
				//Use a dataset to attempt the merge in
				DataSet ds = new DataSet();
				// Merges into copies, so a failed merge leaves both tables untouched.
				ds.Tables.Add(dtOriginal.Copy());
				ds.Merge(dtToMerge.Copy());
				canMerge = true;
				}
			catch
				{
				//Any error occurring here resulted from an inability to merge.
				//Just return false in any of these cases.
				canMerge = false;
				}
			return canMerge;
			}
		/// <summary>
		/// Fills any blank strings with a space - there seems to be a problem with
		/// OleDbDataAdapter for not creating updateable SQL
		/// </summary>
		/// <param name="dt">DataTable that is being filled with data</param>
		private static void FillBlanks(DataTable dt)
			{
			foreach(DataColumn col in dt.Columns)
				{
				// Only non-nullable string columns; a DBNull value in one would make the cast
				// throw.
				if((col.DataType == System.Type.GetType("System.String")) && (!col.AllowDBNull))
					{
					foreach(DataRow row in dt.Rows) 
						if((string)row[col.ColumnName] == "") row[col.ColumnName] = " ";
					}
				}
			}
		/// <summary>
		/// Sets all blank memo strings in the dataset to a space - to cope with
		/// the datareader error where OLEDB 4 cannot cope with memo fields with an empty string
		/// This is a workaround as I cannot see any way of preventing corrupted memo fields!!
		/// </summary>
		/// <param name="dt">DataSet being loaded</param>

		private static void SetMemoBlank(DataTable dt)
			{
			foreach(DataColumn col in dt.Columns)
				{
				// Applies to memo-sized strings (MaxLength over 255); the as-cast lets DBNull
				// values through unchanged.
				if((col.DataType == System.Type.GetType("System.String")) && (col.MaxLength > 255))
					{
					foreach(DataRow row in dt.Rows) 
						if((row[col.ColumnName] as string) == "") row[col.ColumnName] = " ";
					}
				}
			}
		/// <summary>
		/// Loads xml into a database based on the schema definition passed
		/// </summary>
		/// <param name="filepath">Required database filepath</param>
		/// <param name="newDatabase">When true, all databases are loaded irrespective of the update flag</param>
		/// <param name="dsNew">Dataset contining data loaded from xml</param>
		public static void LoadDatabaseData(string filepath, bool newDatabase, DataSet dsNew)
		{
			//Get the database structure
			string connStr = GLOBALS.DBProvider + filepath + ";" + GLOBALS.DBPasswordString;
			// One connection is reused for every table; it is opened and closed on each pass of
			// the loop.
			OleDbConnection conn = new OleDbConnection(connStr);
			try
			{
				DataTable dtSchema = GetDatabaseSchema(filepath);
				//Enumerate all tables
				foreach(DataRow dtRow in dtSchema.Rows)
				{
					//Create the connection
					conn.Open();
					// Brackets are added so that the name matches the dataset tables, and so that
					// the SQL works with spaces in names.
					string tableName = "[" + (string)dtRow["TABLE_NAME"]+ "]";
					//Dont bother with tables that dont exis in the dataset or are not be updated
					if(("TABLE" == (string)dtRow["TABLE_TYPE"]) && AllowUpdate(newDatabase, tableName) && ((dsNew.Tables[tableName] != null) && (dsNew.Tables[tableName].Rows.Count > 0)))
					{
						//Check if we have any memo strings and set these to a space (problem
						//with OleDbDataReader aborting on empty memo fields)
						SetMemoBlank(dsNew.Tables[tableName]);
						//Open the connection and create a new datatable to store xml datasettable in
						DataTable dt = new DataTable(tableName);
						OleDbDataAdapter da = new OleDbDataAdapter("SELECT * FROM " + tableName, conn);
						OleDbCommandBuilder cmdBuilder = new OleDbCommandBuilder(da);
						// Brackets around generated column names allow reserved words and spaces.
						cmdBuilder.QuotePrefix = "[";
						cmdBuilder.QuoteSuffix = "]";
						try
						{
							// With a primary key the rows can be updated or inserted; without one
							// the table is only seeded when it is empty.
							bool wildcard = (dsNew.Tables[tableName].PrimaryKey.Length > 0);
							if(wildcard)
							{
								da.UpdateCommand = cmdBuilder.GetUpdateCommand();
								da.InsertCommand = cmdBuilder.GetInsertCommand();
								//Fill the datatable
								da.Fill(dt);
								//Fill any blank strings with a space to sort out OleDbDataAdapter bug
								FillBlanks(dt);
								//Attempt to merge with existing data if possible
								if(CanMerge(dsNew.Tables[tableName], dt)) dsNew.Merge(dt, true, MissingSchemaAction.Add);
								else
								{
									//Remove all relationships to allow the replace
									DataRelationCollection drc = dsNew.Tables[tableName].ParentRelations;
									// Relations are removed from the end backwards because each
									// removal shrinks the collection.
									for(int count=drc.Count - 1; count >= 0; count--) drc.Remove(drc[count]);
									DataRelationCollection crd = dsNew.Tables[tableName].ChildRelations;
									for(int count=crd.Count - 1; count >= 0; count--) crd.Remove(crd[count]);
									//If we cant then replace the table in its entirity
									dsNew.Tables.Remove(tableName);
									dsNew.Tables.Add(dt);
								}
								FillBlanks(dsNew.Tables[tableName]);
								//Push the data back into the database
								da.Update(dsNew, tableName);
							}
							else //Use an insert if no primary key is found
							{
								//DbCommandBuilder seems to needs a PK to create a meaningful where clause - as
								//we dont know in advance which columns will be needed the we need to use the wildcard
								//select *
								da.Fill(dt);
								// Seeding only happens when the table is empty, so existing rows
								// are never duplicated.
								if(dt.Rows.Count == 0)
								{
									da.InsertCommand = cmdBuilder.GetInsertCommand();
									foreach(DataRow row in dsNew.Tables[tableName].Rows)
									{
										foreach(OleDbParameter param in da.InsertCommand.Parameters)
											param.Value = row[param.SourceColumn];
										try
										{
											da.InsertCommand.ExecuteNonQuery();
										}
										catch(Exception ex)
										{
											// A failed row is written to the console and the
											// remaining rows are still inserted.
											Console.WriteLine(tableName + " " + ex.Message);
										}
										Thread.Sleep(0);
									}
								}
							}
						}
						catch(Exception ex)
						{
							// Errors are written to the console, so one bad table does not stop
							// the others from loading.
							Console.WriteLine(ex.Message + ex.Source);
						}
					}
					conn.Close();
					Thread.Sleep(0);
			}
		}
		finally
			{
			// Makes sure the connection is closed even when the schema read or a table load
			// throws.
			conn.Close();
			}
		}
	}
}
