/*
 * Builds and fills a database from folders of .sql files. MakeTables runs each table script,
 * MakeQueries saves each query file as a stored query through the toolset, MigrateData runs
 * scripts in the order listed in a CSV file, and DropTables runs one script file. Setting a source
 * directory property scans it for *.sql files at that moment, so files added later are not seen.
 * Each run method returns silently when the connection string is empty or its file list is null or
 * empty, and after each file it raises TaskPerformed with the query name passed as the sender.
 */
using System;
using System.Data; 
using System.Data.OleDb;
using System.Windows.Forms; 
using System.Runtime.CompilerServices;
using System.IO;

using  BRAROZO.Core.DataAccess;


namespace BRAROZO.Core.DataAccess.DataMigration
	{
	public class Migration
		{
		#region Class Members
		/// <summary>
		/// While this stays empty, every run method returns without doing anything.
		/// </summary>
		private string connectString = "";
		private string   makeTableSourceDir  = "";
		private string   queryDefSourceDir   = "";
		private string   migrateQuerySourceDir = "";
		private string   dropTableSourceFile =  ""; 
        
        string[]  makeTableFileNames;
		string[]  queryDefFileNames;
		string[]  migrateQueryFileNames;
		string   queryFileExtension   = "*.sql";
		
		/// <summary>
		/// The accessors are synchronized, so subscribing and unsubscribing from several threads
		/// cannot lose an update to this delegate.
		/// </summary>
		private EventHandler handler;
		public event System.EventHandler TaskPerformed
			{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
				{
				handler += value;
				}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove 
				{
				handler -= value;
				}
			}
		#endregion

		#region Constructor
		public Migration() { }
		#endregion

		#region Properties
		public string Connection { get {return connectString; } set {connectString = value; } }
		/// <summary>
		/// Static, so it uses only the string passed in and none of the instance's settings.
		/// </summary>
		public static void MakeDatabase(string connectString ) {ADODBToolset.DBToolSetClass toolSet = new ADODBToolset.DBToolSetClass ();  toolSet.CreateDatabase(connectString);}
		public string MakeTableSource
			{
			get { return makeTableSourceDir; }
			set 
				{
				// Clearing first means a missing directory leaves the list null instead of keeping
				// an earlier folder's files; the path itself is stored either way.
				makeTableFileNames = null;
				if (Directory.Exists(value))
				  makeTableFileNames = Directory.GetFiles(value, queryFileExtension);
				makeTableSourceDir = value;
				}
			}
		public string QueryDefSource
			{
			get { return queryDefSourceDir; }
			set 
				{
				queryDefFileNames = null;
				if (Directory.Exists(value))
				  queryDefFileNames = Directory.GetFiles(value, queryFileExtension);
				queryDefSourceDir = value;
				}
			}
		public string MigrateQuerySource 
			{
			get {return migrateQuerySourceDir; }
			set 
				{
				migrateQueryFileNames = null;
				if (Directory.Exists(value))
				  migrateQueryFileNames = Directory.GetFiles(value, queryFileExtension);
				migrateQuerySourceDir = value;
				}
			}
		public string  DropTableSource { get { return  dropTableSourceFile; } set { dropTableSourceFile = value; } }
		/// <summary>
		/// Counts one for the drop script whenever its path is not null, and the default empty
		/// string counts. After MigrateData the migrate count is the number of CSV entries, blank
		/// ones included.
		/// </summary>
		public int TotalTasks
			{
			get
				{
				int retval = 0;
				if (makeTableFileNames != null)
				    retval = retval + makeTableFileNames.Length;
				if (queryDefFileNames != null )
				    retval = retval + queryDefFileNames.Length;
				if (migrateQueryFileNames != null )
				    retval = retval + migrateQueryFileNames.Length;
				if ( dropTableSourceFile != null )
				    retval = retval + 1;
				return retval;
				}
			}
		#endregion

		#region Methods
		public void MakeTables()
			{
			if (connectString=="")
				return;
			
			if ( makeTableFileNames == null || makeTableFileNames.Length == 0 )
				return;

			System.IO.StreamReader strm = null;
			string sql  = "";
			OleDbCommand odc;
			
			foreach (string nm in makeTableFileNames)
				{
				if ( nm == "" || nm==null) 
					continue;

				strm    = System.IO.File.OpenText(nm);
				sql     = strm.ReadToEnd();
				strm.Close();

				odc = new OleDbCommand (sql);
				odc.CommandType = System.Data.CommandType.Text;
			    dataLayer.ExecuteOLEReader( connectString,odc);
				// The name strips the directory, its separator and ".sql": with directory "C:\q"
				// (4 characters) and file "C:\q\a.sql" (10), Substring(5, 10-(4+5)) gives "a".
				if (handler != null)
		                handler(nm.Substring (makeTableSourceDir.Length +1, nm.Length -(makeTableSourceDir.Length + queryFileExtension.Length)), new EventArgs() );
				odc = null;
				}
			}
		
		
		public void MigrateData()
			{
			if (connectString=="")
				return;
			if ( migrateQueryFileNames == null || migrateQueryFileNames.Length == 0 )
				return;

			System.IO.StreamReader strm    = null;
			string sql     = "";
			OleDbCommand odc;
			
			string execOrder = "";
			string[] execOrderArray;
			// Execution order comes from this file and not from the directory scan, so only the
			// scripts it lists are run.
			execOrder = migrateQuerySourceDir+"\\aaaMigrateExecOrder.csv";
			strm    = System.IO.File.OpenText(execOrder);
			sql     = strm.ReadToEnd();
			// Splitting on '\r' and '\n' separately makes "a.sql\r\nb.sql" give "a.sql", "",
			// "b.sql"; the empty entries are skipped in the loop.
			execOrderArray = sql.Split("\r\n".ToCharArray());
			
			// Replaces the scanned list with names relative to the source directory, which also
			// changes TotalTasks from here on.
			migrateQueryFileNames = execOrderArray;
			strm.Close();
			
			sql="";
			foreach (string nm in migrateQueryFileNames)
			{
			// Only a NullReferenceException is caught and logged, so the loop continues past it;
			// any other exception leaves the method.
			try {
				if ( nm == "" || nm==null) 
					continue;

				strm    = System.IO.File.OpenText(migrateQuerySourceDir+"\\"+nm);
				sql     = strm.ReadToEnd();
				strm.Close();

				odc = new OleDbCommand (sql);
				odc.CommandType = System.Data.CommandType.Text;
				Console.WriteLine("The query Body is: "+nm);
				dataLayer.ExecuteOLEReader( connectString,odc);
				
				string formattedFileName = "";
				// Rebuilding the full path lets the same substring arithmetic as MakeTables
				// produce the bare query name.
				formattedFileName = migrateQuerySourceDir+"\\"+nm; 

				if (handler != null)
		                handler(formattedFileName.Substring (migrateQuerySourceDir.Length +1, formattedFileName.Length -(migrateQuerySourceDir.Length + queryFileExtension.Length)), new EventArgs() );
				
				Console.WriteLine (nm);
				}
			catch (System.NullReferenceException ex)
				{
				Console.WriteLine("Null Reference on:" + nm+"\n:" + sql + ":\n" + ex.Message);
				}
			}
			odc = null;
			}

		public void DropTables()
			{
		if (connectString=="")
			return;
		if ( dropTableSourceFile == null )
			return;

		System.IO.StreamReader strm    = null;
		string sql     = "";
		OleDbCommand odc;

		// The whole file is sent as one command, and the event below passes the full path, not a
		// trimmed name.
		strm    = System.IO.File.OpenText(dropTableSourceFile);
		sql     = strm.ReadToEnd();

		odc = new OleDbCommand (sql);
		odc.CommandType = System.Data.CommandType.Text;
		dataLayer.ExecuteOLEReader( connectString,odc);

		if ( handler != null )
				handler(dropTableSourceFile, new EventArgs() ); 
				
			}
		
		
		public void MakeQueries()
			{
			if (connectString=="")
				return;
			if ( queryDefFileNames == null || queryDefFileNames.Length == 0 )
				return;
			
			System.IO.StreamReader strm = null;
			string sql  = "";
			
			try
				{
				ADODBToolset.DBToolSetClass toolSet = new ADODBToolset.DBToolSetClass ();
  
				foreach (string nm in queryDefFileNames)
					{
					if ( nm == "" || nm==null) 
						continue;
					strm    = System.IO.File.OpenText(nm);
					sql     = strm.ReadToEnd();
					strm.Close();
                
					// Empty files create nothing and raise no event.
					if (sql.Length > 0)
						{
						// IndexOf returns -1 when "WHERE" is absent, so in that case any
						// occurrence of "pn", "ps" or "pdt" makes it a parameter query.
						if (sql.IndexOf ("pn") > sql.IndexOf ("WHERE") || 
							sql.IndexOf ("ps") > sql.IndexOf ("WHERE") || 
							sql.IndexOf ("pdt")> sql.IndexOf ("WHERE"))
							toolSet.CreateParameterQuery(connectString, nm.Substring (queryDefSourceDir.Length +1, nm.Length -(queryDefSourceDir.Length + queryFileExtension.Length)), sql); 
						else
							toolSet.CreateQuery(connectString, nm.Substring (queryDefSourceDir.Length +1, nm.Length -(queryDefSourceDir.Length + queryFileExtension.Length)), sql); 
						
						if (handler != null)
							handler(nm.Substring (queryDefSourceDir.Length +1, nm.Length -(queryDefSourceDir.Length +queryFileExtension.Length)), new EventArgs() ); 
						}
					}
				}
			catch (Exception ex)
				{
				// The message is logged and the exception rethrown, so any files after the failing
				// one are not processed.
				Console.WriteLine(ex.Message);
				throw;
				}
			}
		#endregion
		}
	}
