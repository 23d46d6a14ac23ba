using System;
using System.Windows.Forms;
using System.Data;
using System.Data.OleDb;
using System.Reflection;
using ADOX;
using BRAROZO.SME.Financials.CustomExceptions;

namespace BRAROZO.Core.DataAccess
{
    public class UpgradeDatafile
	{
        #region Constants/Fields
        private const string SCHEMAFILE_CONSTANT = "financials_schema.xsd";
        private const string DEFAULTSFILE_CONSTANT = "financials_data.xml";
        private const string QUERYFILE_CONSTANT = "financials_query.xml";

		private string m_databaseVersion = null;
        private string m_applicationVersion = null;
		string connectionString = "";
		
		OleDbConnection oleDbConn = new OleDbConnection();
		#endregion

		#region Construction
		public UpgradeDatafile(string connection) 
		{
			connectionString = connection;
			// The upgrade runs inside construction. Creating this object against an outdated file
			// changes that file, and a newer file makes the constructor throw.
			if (DatabaseRequiresUpgrade()) RunUpgradeDatafile();
		}
		#endregion

		#region Private Methods
		/// <summary>
		/// Run the upgrade datafile method.
		/// </summary>
		void RunUpgradeDatafile()
        {
            try
            {
		        MessageBox.Show ("This datafile is about to be upgraded.  Please wait, this may take a few moments...",
			        "Datafile Upgrade", 
			        MessageBoxButtons.OK, 
			        MessageBoxIcon.Information);

                Cursor.Current = Cursors.WaitCursor;
                // erase all custom queries.
                DropAllQueries();

                // Stored queries are dropped before the schema is rebuilt, and the rebuild
                // supplies the query file again. Later steps call stored queries by name, so they
                // have to follow this step.
                UpdateDatabaseSchema(); // update database schema

                RandomModifications();

                // update nominal list
                FillInGapsInNominalList();
                UpdateNominalList();

                // add missing nominal rate records
                AddMissingRefNomRates();

                // set the default indicator code
                SetDefaultIndicatorCode();

                // update EC Goods VAT code
                UpdateECGoodsVATCode();

                //update datafile version number
                UpdateDatafileVersionNumber();
            }
            catch(Exception ex)
            {
                System.Diagnostics.Trace.WriteLine("Upgrade Error: " + ex.ToString());
                // Any failure is wrapped with both version strings and the file name so that the
                // caller can report which file failed to upgrade.
                throw new UpgradeException(ex,m_databaseVersion,m_applicationVersion,FinancialsException.ExtractFilenameFromConnectionString(connectionString));
            }
            finally
            {
                // The wait cursor is restored even when the upgrade throws.
                Cursor.Current = Cursors.Default;
            }

            MessageBox.Show ("This datafile has successfully been upgraded.", 
						     "Datafile Upgrade", 
						     MessageBoxButtons.OK, 
						     MessageBoxIcon.Information);
        }
		
		string GetCurrentDatafileVersion()
		{
			string databaseVersion = null;

			OleDbDataReader oleDbReader = null;
			OleDbCommand oleDbComm = new OleDbCommand();
			oleDbComm.CommandType = System.Data.CommandType.StoredProcedure;  
			oleDbComm.CommandText = "qrySelectSessionData";			
						
			try
			{
				oleDbReader = dataLayer.ExecuteOLEReader(connectionString, oleDbComm);
                
				if (oleDbReader != null && oleDbReader.Read())
				{
					if (! (oleDbReader["Version"] == System.DBNull.Value))
						databaseVersion = oleDbReader["Version"].ToString();
				}

			}
			finally
			{
				if (oleDbReader != null)
				{
					if (!oleDbReader.IsClosed) oleDbReader.Close();
					dataLayer.CloseDatabaseConnection(connectionString);
				}
			}
			
			return databaseVersion;
		}

		public bool DatabaseRequiresUpgrade()
		{
			bool requiresUpgrade = false;
			m_databaseVersion = GetCurrentDatafileVersion();
            m_applicationVersion = Application.ProductVersion;
			
			// if there is any problem with the glProductVersion, its an old version
			if (m_databaseVersion == null)
				requiresUpgrade = true;
			
			//Get the versions as string arrays
			else
			{
				string[] dbVersion = m_databaseVersion.Split(new char[]{'.'}, 4);
				string[] appVersion = m_applicationVersion.Split(new char[]{'.'}, 4);
			
				for (int i = 0; !requiresUpgrade && i < 4; i++)
				{
					//Get each element of the array as a number, defaulting to zero if not there
					int databaseIndex = 0;
					// A part that is not numeric makes Convert.ToInt32 throw, so a malformed
					// stored version aborts the check rather than forcing an upgrade.
					if (i < dbVersion.Length) databaseIndex = Convert.ToInt32(dbVersion[i]);
					
					int appIndex = 0;
					if (i < appVersion.Length) appIndex = Convert.ToInt32(appVersion[i]);					
	
					// database requires upgrade if any of the four values is lower
					if (databaseIndex < appIndex)
						requiresUpgrade = true;
					// application is from earlier version will not save it to file
					else if (databaseIndex > appIndex)
						throw new DatafileFromLaterVersionException(m_databaseVersion,m_applicationVersion, FinancialsException.ExtractFilenameFromConnectionString(connectionString));
				}
			}
			return requiresUpgrade;
		}

        void DropAllQueries()
        {
            // create the db objects   
            ADOX.Catalog cat = new ADOX.CatalogClass();
            ADODB.Connection connection = new ADODB.ConnectionClass();
            connection.Open(connectionString,"","",0);
            cat.ActiveConnection = connection;

            // Stored procedures and views are both dropped through the same table drop helper,
            // which takes the object's name.
            foreach (ADOX.Procedure p in cat.Procedures)
                TableOperations.DropTable(connectionString,p.Name);

            foreach (ADOX.View v in cat.Views)
                TableOperations.DropTable(connectionString,v.Name);

            connection.Close();
        }

		/// <summary>
		/// Upgrade or create the datafiles schema
		/// </summary>
		void UpdateDatabaseSchema()
		{

            // get the run location path
            Assembly a = Assembly.GetExecutingAssembly();
            string s = a.Location;
            // build the compact database path
            string refDatabasePath = System.IO.Path.GetDirectoryName(s) + System.IO.Path.DirectorySeparatorChar;
            string strFinancialdataSchema = refDatabasePath + SCHEMAFILE_CONSTANT;
            string strFinancialdataDefaults = refDatabasePath + DEFAULTSFILE_CONSTANT;
            string strFinancialdataQuery = refDatabasePath + QUERYFILE_CONSTANT;

		    // update database schema
            dataLayer.CreateNewDatabase(connectionString.Substring(connectionString.IndexOf("Data Source=") + 12), "", strFinancialdataSchema, strFinancialdataDefaults, strFinancialdataQuery);

            #region WaitForLatestTableInPlace
            //
            //  Wait for the table record to be in place
            //	
            // make sure we don't get an infinite loop by trying 10 times and then give up
            int maxTries = 10;
            bool found = false;
            // The check query is retried up to 10 times with no pause between tries. If the table
            // still cannot be opened after that, the loop ends silently and the upgrade continues.
            for (int i = 1; i <= maxTries && !found; i++)
            {
                OleDbDataReader oleDbReader = null;                 
                OleDbCommand oleDbComm = null;
                OleDbConnection oleDBConn = null;
                
                try
                {                       
                    oleDBConn  = new OleDbConnection(connectionString);
                    oleDbComm = new OleDbCommand();
                    oleDbComm.CommandType = System.Data.CommandType.StoredProcedure;;
                    oleDbComm.CommandText = "qrySelectUpgradeCheck";
                    oleDbComm.Connection = oleDBConn;
                    oleDBConn.Open();

                    // execute and get results as an OleDbDataReader and the 
                    // below allows for closing the connection when datareader is closed
                    oleDbReader = oleDbComm.ExecuteReader(CommandBehavior.CloseConnection);

                    // will only read if there are records
                    if(oleDbReader.HasRows)
                        oleDbReader.Read();
                       					
					// if successful the query could be executed
                    found = true;                    
                }
                catch (OleDbException ex)
                {
                    // -2147217865 (80040E37) 
                    // occurs during the upgrade when the database cannot be accessed because 
                    // the table is being copied over
                    if ( ex.ErrorCode == -2147217865)//(80040E37)
                    {
                        System.Diagnostics.Trace.WriteLine( "OleDBError:" + ex.ToString());
                        found = false;
                    }
                    // catches all other OleDbExceptions
                    else
                    {
                        System.Diagnostics.Trace.WriteLine("OleDBError:" + ex.ToString());
                        throw ex;
                    }
                }
                finally
                {
                    if (oleDbReader != null)
                        oleDbReader.Close();			

                    if(oleDbComm != null)
                        oleDbComm.Dispose();
				
                    if(oleDBConn != null)
                    {
                        oleDBConn.Close();
                        oleDBConn.Dispose();
                    }
                }
            }

            #endregion
        }

		private void UpdateDatafileVersionNumber()
		{
			OleDbDataReader oleReader = null;
			OleDbCommand oleComm = new OleDbCommand();
			oleComm.CommandType = System.Data.CommandType.Text;

			try
			{
				oleComm.CommandText = "UPDATE refConfig SET Version = ?";
				oleComm.Parameters.Add(new OleDbParameter("Version", Application.ProductVersion));
				oleReader = dataLayer.ExecuteOLEReader(connectionString, oleComm);
			}
			catch (Exception ex)
			{
				Console.WriteLine(ex.Message);
				// Errors while stamping the version are written to the console and then passed on,
				// so the upgrade is not reported as successful.
				if(oleReader!=null && !oleReader.IsClosed)
					oleReader.Close();
				throw;
			}
		}

		/// <summary>
		/// Manages any existing problems with the dataset
		/// </summary>
		void RandomModifications()
		{                
			// If the datafile does not contain a non-EU entry, insert one
			bool insertNonEUCode = false;
			OleDbDataReader oleDbReader = null;
			OleDbCommand oleDbComm = null;
			OleDbConnection oleDBConn = null;

			try
			{
				oleDBConn = new OleDbConnection(connectionString);
				oleDbComm = new OleDbCommand();
				oleDbComm.CommandType = System.Data.CommandType.StoredProcedure;;
				oleDbComm.CommandText = "qrySelectNonEUCodeExists";
				oleDbComm.Connection = oleDBConn;
				oleDBConn.Open();

				// execute and get results as an OleDataReader and the 
				// below allows for closing the connection when datareader is closed
				oleDbReader = oleDbComm.ExecuteReader(CommandBehavior.CloseConnection);

				// A non-EU code is inserted only when the check query returns no rows, so running
				// this again adds no duplicate.
				if (oleDbReader != null)
					insertNonEUCode = !(oleDbReader.HasRows);

			}
			catch (OleDbException ex)
			{
				insertNonEUCode = false;
				System.Diagnostics.Trace.WriteLine("OleDBError:" + ex.ToString());
				throw ex;
			}

			finally
			{
				if (oleDbReader != null)
					oleDbReader.Close();			

				if(oleDbComm != null)
					oleDbComm.Dispose();
				
				if(oleDBConn != null)
				{
					oleDBConn.Close();
					oleDBConn.Dispose();
				}
			}

			// if no non-eu code insert one
			if (insertNonEUCode) InsertNonEUCode();

		}


        private void SetDefaultIndicatorCode()
        {
            Version VersionOneFiveThreeTen = new Version("1.5.3.10");
            // Version requires two to four numeric parts. A malformed stored version
            // throws here, late in the upgrade, after the schema has already been rebuilt.
            Version DatabaseVersion = new Version(m_databaseVersion == null ? "0.0" : m_databaseVersion);
            if (DatabaseVersion < VersionOneFiveThreeTen)
            {
                // Order matters here. Every line is reset to indicator 0 first, then the
                // purchase-side subset is overwritten with 1. Reversing the two statements would
                // leave every line at 0.
                string commandSetAllIndicandCodesToSales =
                    "UPDATE tblInvoiceLine " +
                    "SET tblInvoiceLine.IndCodeID = 0";
                string commandSetAllPurchaseIndicatorCodesToOther =
                    "UPDATE tblInvoiceLine " +
                    "SET tblInvoiceLine.IndCodeID = 1 " +
                    "WHERE tblInvoiceLine.InvoiceID IN " +
                    "(SELECT tblInvoice.InvoiceID FROM ((tblInvoice INNER JOIN tblContact ON tblContact.ContactID = tblInvoice.ContactID) INNER JOIN tblBusinessRules ON tblBusinessRules.ContactID = tblContact.ContactID ) WHERE (tblBusinessRules.EECCode <> 'GB' AND tblBusinessRules.EECCode <> 'XX') AND (tblInvoice.SalesTrans <> 0 AND tblInvoice.PurchTrans = 0))";

                OleDbConnection oleDbConn = new OleDbConnection(connectionString);
                OleDbCommand oleDbComm = new OleDbCommand();
                oleDbComm.Connection = oleDbConn;

                try
                {
                    oleDbConn.Open();
                    oleDbComm.CommandText = commandSetAllIndicandCodesToSales;
                    oleDbComm.ExecuteNonQuery();
                    oleDbComm.CommandText = commandSetAllPurchaseIndicatorCodesToOther;
                    oleDbComm.ExecuteNonQuery();

                }
                catch (OleDbException oleex)
                {
                    throw new ApplicationException("Couldn't set default indicator code", oleex);
                }
                finally
                {
                    if (oleDbConn.State == System.Data.ConnectionState.Open) oleDbConn.Close();
                    oleDbConn.Dispose();
                    oleDbConn = null;
                }

                oleDbComm.Dispose();
                oleDbComm = null;
            }
            
        }

		void InsertNonEUCode()
		{
			OleDbCommand oleDbComm = null;
			OleDbConnection oleDbConnection = null;

			try
			{
				oleDbConnection = new OleDbConnection(connectionString);	
				oleDbComm = new OleDbCommand();
				oleDbComm.CommandType = System.Data.CommandType.StoredProcedure;;
				oleDbComm.CommandText = "qryInsertIntoECCodes";
				oleDbComm.Connection = oleDbConnection;
				oleDbConnection.Open();

				// no return argument required
				oleDbComm.ExecuteNonQuery();

			}
			catch (OleDbException ex)
			{
				System.Diagnostics.Trace.WriteLine("OleDBError:" + ex.ToString());
				throw ex;
			}
			finally
			{
				if(oleDbComm != null)
					oleDbComm.Dispose();
				
				if(oleDbConnection != null)
				{
					oleDbConnection.Close();
					oleDbConnection.Dispose();
				}
			}
		}

		void AddMissingRefNomRates()
		{
			OleDbCommand oleDbComm = null;
			OleDbConnection oleDbConnection = null;

			try
			{
				oleDbConnection = new OleDbConnection(connectionString);
				oleDbComm = new OleDbCommand();
				oleDbComm.CommandType = System.Data.CommandType.StoredProcedure;;
				oleDbComm.CommandText = "qryInsertMissingNominalRates";
				oleDbComm.Connection = oleDbConnection;
				oleDbConnection.Open();

				// no return argument required
				oleDbComm.ExecuteNonQuery();

			}
			catch (OleDbException ex)
			{
				System.Diagnostics.Trace.WriteLine("OleDBError:" + ex.ToString());
				throw ex;
			}
			finally
			{
				if(oleDbComm != null)
					oleDbComm.Dispose();
				
				if(oleDbConnection != null)
				{
					oleDbConnection.Close();
					oleDbConnection.Dispose();
				}
			}
		}

        /// <summary>
        /// Once upgrade has finished, update any vat codes with out of 
        /// date descriptions
        /// Removes EC Goods and adds EC Trade
        /// </summary>
        private void UpdateECGoodsVATCode()
        {
            string validity = "EC Goods", 
                   updateString = "EC Trade";

            string commandVATCode = "select count(vatCode) from refVatCodes where vatCode = 8 and desc = '" + validity + "'";
            string commandUpdateVATCodeDesc = "update refVatCodes set desc = '" + updateString + "' where vatCode = 8";

            OleDbConnection connection = new OleDbConnection(connectionString);
            OleDbCommand command = new OleDbCommand(commandVATCode, connection);

            int count = 0;

            try
            {
                connection.Open();

                // In this provider COUNT comes back as an Int32, which is what the unboxing cast
                // here relies on.
                count = (int)command.ExecuteScalar();

                // The description is renamed only when exactly one code 8 row still has the old
                // text. A file already showing the new text, or one with no such row, is left
                // unchanged.
                if (count == 1)
                {
                    command.CommandText = commandUpdateVATCodeDesc;
                    command.ExecuteNonQuery();
                }
                
            }
            catch (OleDbException oledbex)
            {
                System.Diagnostics.Trace.WriteLine("OleDbError:" + oledbex.ToString());
                throw oledbex;
            }
            finally
            {
                if (connection != null)
                {
                    connection.Close();
                    connection.Dispose();
                }

                if (command != null)
                    command.Dispose();
            }
        }

        void UpdateNominalList()
        {
            string[] sub = m_databaseVersion == null ? new string[0] : m_databaseVersion.Split(new char[] { '.' }, 4);
            string[] subThreshold = "1.0.3.0".Split(new char[] { '.' }, 4);

            bool lowVersion = true;

            int count = 0;
            foreach (string s in sub)
            {
                // m_databaseVersion may be null here. A file with no version takes the
                // upgrade path and is treated as a low version.
                if (Convert.ToInt32(s) != Convert.ToInt32(subThreshold[count]))
                {
                    lowVersion = Convert.ToInt32(s) < Convert.ToInt32(subThreshold[count]);
                    break;
                }

                count++;
            }

                if (lowVersion == true)
                {
                    AddNewNominalAccRecord("", "RESERVES", "K", "B", 0, 0, 0, 0, false);

                    // The VAT code of 9 and the group codes are passed as they stand to the stored
                    // insert.
                    AddNewNominalAccRecord("9720", "Reserves", "K", "B", 0, 0, 9, 0, false);

                }
        }


        void AddNewNominalAccRecord(string analysisCode, string description, string groupCode, string subGroupCode, int internalCode, int nominalSet, int VATCode, int controlAcc, bool Assigned)
        {
            OleDbDataReader oleReader = null;
            OleDbCommand oleComm = new OleDbCommand();
            oleComm.CommandType = System.Data.CommandType.StoredProcedure;

            oleComm.Parameters.Add("AnalCode1", analysisCode.ToString());
            oleComm.Parameters.Add("psDescription", description.ToString());
            // -1 is the OLE DB/Access value for true in a boolean column.
            oleComm.Parameters.Add("pboolInUse", -1);
            oleComm.Parameters.Add("psGroup", groupCode.ToString());
            oleComm.Parameters.Add("pnInternal", subGroupCode.ToString());
            // The parameter name "pnInternal" appears twice. Stored query parameters here are
            // bound by position, so the order of these Add calls has to match the query's
            // parameter order, not the names.
            oleComm.Parameters.Add("pnInternal", internalCode.ToString());
            oleComm.Parameters.Add("pnNominalSet", nominalSet.ToString());
            oleComm.Parameters.Add("pnVatCode", VATCode.ToString());
            oleComm.Parameters.Add("pnControlAccount", controlAcc.ToString());
            oleComm.Parameters.Add("pbAssigned", Assigned);
            oleComm.Parameters.Add("pdtCreated", DateTime.Now.ToLongDateString() + " " + DateTime.Now.ToLongTimeString());
            oleComm.CommandText = "qryInsertIntoNominalList";
            oleReader = dataLayer.ExecuteOLEReader(connectionString, oleComm);
            if (oleReader != null && !oleReader.IsClosed)
                oleReader.Close();
        }

        /// <summary>
        /// In previous code the array of NominalIDs was stored in a way that used the index
        /// as the relative code in the array.
        /// Fills in these gaps left by other conditions 
        /// </summary>
        void FillInGapsInNominalList()
        {
            System.Collections.ArrayList inserts = new System.Collections.ArrayList();
            int index = 0;
            int NID = 0;
            OleDbConnection connection = null;
            OleDbCommand selectcommand = null;
            OleDbDataReader reader = null;

            try
            {
                // select every nominal id that pertains to the nominal list and itereate through it, comparing found 
                // numbers to the last one, this is sorted by id order already
                connection = new OleDbConnection(connectionString);
                selectcommand = new OleDbCommand();
                selectcommand.CommandType = System.Data.CommandType.StoredProcedure;
                selectcommand.CommandText = "qrySelectEveryNominalId";
                selectcommand.Connection = connection;
                connection.Open();
                reader = selectcommand.ExecuteReader(CommandBehavior.CloseConnection);

                while (reader.Read())
                {
                    // A null or non-integer NominalID fails the cast and stops the whole upgrade.
                    // It is not skipped.
                    try { NID = (int)reader["NominalID"]; }
                    catch (Exception ex)
                    {
                        System.Diagnostics.Debug.WriteLine(ex.Message);
                        NID = index;
                        throw ex;
                    }

                    // IDs are expected in ascending order from the stored query. index starts at
                    // 0, so a first ID of 3 records 1 and 2 as gaps.
                    if (NID > index + 1)
                    {
                        // Each missing ID between the last one seen and this one is recorded.
                        // Example: after 3, reading 7 adds 4, 5 and 6. A repeated ID, or one lower
                        // than the last, adds nothing and just moves index.
                        while (NID > index + 1)
                            inserts.Add(++index);
                    }
                    //set last found number to index
                    index = NID;
                }
            }
            catch (Exception ex)
            {
                System.Diagnostics.Trace.WriteLine(ex.Message);
                throw ex;
            }
            finally { if (reader != null) reader.Close(); if (selectcommand != null) selectcommand.Dispose(); }

            // at this point we have a list of gaps that require filling
            // insert these as placeholders, and sort out wht type and code they should have later
            OleDbCommand insertcommand = null;
            try
            {
                insertcommand = new OleDbCommand();
                insertcommand.CommandType = System.Data.CommandType.StoredProcedure;
                insertcommand.CommandText = "qryInsertLegacyPlaceholderNominalCode";
                // This reuses the connection the reader opened. Closing the reader with
                // CloseConnection left it closed, and the Closed case below reopens it before the
                // first insert.
                insertcommand.Connection = connection;

                foreach (int placeholderID in inserts)
                {
                    // Parameters are cleared on each pass so that every call to the stored query
                    // carries exactly one NominalID.
                    insertcommand.Parameters.Clear();
                    insertcommand.Parameters.Add(new OleDbParameter("NominalID", System.Data.OleDb.OleDbType.Integer)).Value = placeholderID;
                    try
                    {
                        // Only a Closed connection is reopened here. Because insertcommand is
                        // bound to the old connection, swapping in a new one for the busy states
                        // does not rebind the command.
                        switch (connection.State)
                        {
                            case System.Data.ConnectionState.Closed:
                                connection.Open();		// open the cn since it's closed
                                break;
                            case System.Data.ConnectionState.Connecting:
                            case System.Data.ConnectionState.Executing:
                            case System.Data.ConnectionState.Fetching:
                                connection = new OleDbConnection(connectionString);
                                break;
                        }
                        insertcommand.ExecuteNonQuery();
                    }
                    catch (Exception ex)
                    {
                        System.Diagnostics.Trace.WriteLine(ex.Message);
                        throw ex;
                    }
                }
            }
            catch (Exception ex)
            {
                System.Diagnostics.Trace.WriteLine(ex.Message);
                throw ex;
            }
            finally { if (insertcommand != null) insertcommand.Dispose(); if (connection != null) { connection.Close(); connection.Dispose(); } }
        }


        #endregion
    }
}
