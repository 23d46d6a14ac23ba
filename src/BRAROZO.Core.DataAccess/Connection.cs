using System;
using System.Data;
using System.Data.OleDb;

namespace BRAROZO.Core.DataAccess
{
	/// <summary>
	/// Summary description for Connection.
	/// </summary>
	public class Connection
	{
		/// <summary>
		/// Static, so every instance shares it, and nothing shown here sets it; it only labels the
		/// close message.
		/// </summary>
		private static string currentQueryName = "";
		private string _dataConnection = "";
		private OleDbConnection _oleDbConn;
		/// <summary>
		/// Connection constructor
		/// </summary>
		public Connection()
		{
			//Currently does nothing
		}
		/// <summary>
		/// Connection Constructor that takes the connection string
		/// </summary>
		/// <param name="connectionString">Connection string to use for all operations</param>
		public Connection(string connectionString)
		{
			// Opens the connection right away, so building a Connection with a bad string fails in
			// the constructor.
			_dataConnection = connectionString;
			Initialise();
		}
		/// <summary>
		/// Connection Constructor that accepts an open connection
		/// </summary>
		/// <param name="OleDbConn">Connection object</param>
		public Connection(OleDbConnection OleDbConn)
		{
			// The given connection is kept by reference, not copied; Initialise will open it if it
			// is closed.
			_oleDbConn = OleDbConn;
			Initialise();
		}
		/// <summary>
		/// Returns a data reader based on the OleDbCommand passed
		/// </summary>
		/// <param name="oleDbCmd">Command to be executed</param>
		/// <returns>OleDbDataReader object</returns>
		public OleDbDataReader GetDataSet(OleDbCommand oleDbCmd)
		{
			//Define OleDbDataReader
			OleDbDataReader dataReader = null;

			// Assumes a connection object exists; an instance made with the parameterless
			// constructor has none until ConnectionObject or ConnectionString is set.
			try
			{
				//Create a OleDb connection object if not already done so
				if(_oleDbConn.State == ConnectionState.Closed) Initialise();
				// CloseConnection behaviour means disposing the reader closes this shared
				// connection, and the next call reopens it through Initialise.
				oleDbCmd.Connection = _oleDbConn;
				//Execute the SQL passed as type data reader
				dataReader = oleDbCmd.ExecuteReader(CommandBehavior.CloseConnection);
			}
			catch(InvalidOperationException oleInvalidOpsException)
			{
				// Wraps invalid-operation errors so that the failing SQL text appears in the
				// message.
				throw new InvalidOperationException("The command " + oleDbCmd.CommandText + " could not be executed:\n"
					+ oleInvalidOpsException.Message,new Exception(oleInvalidOpsException.Message));
			}
			catch(Exception oleDBException)
			{
				// Rethrowing this way resets the stack trace to this method.
				throw oleDBException;
			}
			//Return data reader
			return dataReader;
		}
		/// <summary>
		/// Executes an OleDB command
		/// </summary>
		/// <param name="oleDbCmd">Command to be executed</param>
		/// <returns>number of rows affected</returns>
		public int ExecuteSQLCommand(OleDbCommand oleDbCmd)
		{
			// Stays 0 if the command affects no rows.
			int numRows = 0;
			try
			{
				//Create a OleDbConnection
				if(_oleDbConn.State == ConnectionState.Closed) Initialise();
				oleDbCmd.Connection = _oleDbConn;
				numRows = oleDbCmd.ExecuteNonQuery();
			}
			catch(InvalidOperationException oleInvalidOpsEx)
			{
				// Only the inner exception of the original is kept as the cause, so the original
				// message is dropped and the cause may be null.
				throw new Exception("The command:" + oleDbCmd.CommandText + " could not be executed",oleInvalidOpsEx.InnerException);
			}
			catch(Exception oleDBEx)
			{
				throw oleDBEx;
			}
			return numRows;
		}
		/// <summary>
		/// Closes the connection
		/// </summary>
		public void CloseConnection()
		{
			// Only an open connection is closed; every other state is just reported on the
			// console.
			if(_oleDbConn.State == ConnectionState.Open)
			{
				try
				{
					_oleDbConn.Close();
					Console.WriteLine("Connection closed by: "+currentQueryName);
				}
				catch(Exception ex)
				{
					throw(new Exception("An error occurred closing the connection",new Exception(ex.Message)));
				}
			}
			else
			{
				switch(_oleDbConn.State)
				{
					case ConnectionState.Broken: Console.WriteLine("The connection is already broken"); break;
					case ConnectionState.Closed: Console.WriteLine("The connection was already closed"); break;
					// Executing and Fetching share one message.
					case ConnectionState.Executing:
					case ConnectionState.Fetching: Console.WriteLine("Connection is executing a command or fetching data"); break;
					default: Console.WriteLine("An unspecified error occurred with the database") ; break;
				}
			}
		}
		/// <summary>
		/// Initialises the OleDbConnection properties
		/// </summary>
		public void Initialise()
		{
			// Creates, fills in and opens the connection only as far as needed, so it can be
			// called again on an existing connection.
			try
			{
				//Create a OleDb connection object
				if(_oleDbConn == null) _oleDbConn = new OleDbConnection(_dataConnection);
				// Covers a connection object that was supplied without a connection string.
				if(_oleDbConn.ConnectionString == "") _oleDbConn.ConnectionString = _dataConnection;
				if(_oleDbConn.State == ConnectionState.Closed) _oleDbConn.Open();
			}
			catch(InvalidOperationException oleInvalidOpsEx)
			{
				// Any invalid-operation error is reported as "already open", whatever caused it.
				throw new Exception("The connection is already open",oleInvalidOpsEx.InnerException);
			}
			catch(OleDbException oleEx)
			{
				throw new Exception("An error occurred trying to create the connection.", oleEx.InnerException);
			}
		}
		/// <summary>
		/// Returns/Sets the connection string used for the connection
		/// </summary>
		public string ConnectionString
		{
			// Changing the string closes an open connection before reopening, and the new string
			// is applied to any existing connection object.
			set 
			{
				_dataConnection = value;
				// With no connection object yet, Initialise creates one from the new string.
				if(_oleDbConn != null && _oleDbConn.State == ConnectionState.Open) CloseConnection();
				if(_oleDbConn != null) _oleDbConn.ConnectionString = value;
				Initialise();
			}
			get { return _dataConnection; }
		}
		/// <summary>
		/// Returns/sets the database connection being used
		/// </summary>
		public OleDbConnection ConnectionObject
		{
			get { return _oleDbConn; }
			set { _oleDbConn = value; }
		}

		/// <summary>
		/// Empty string when no connection object has been made yet.
		/// </summary>
		public string Database
		{
			get 
			{
				if(_oleDbConn != null)
					return _oleDbConn.Database;
				else
					return "";
			}
		}

		/// <summary>
		/// For a Jet connection this is the database file path; empty string when there is no
		/// connection object.
		/// </summary>
		public string DataFilePath
		{
			get 
			{
				if(_oleDbConn != null)
					return _oleDbConn.DataSource;
				else
					return "";
			}
		}
	}
}
