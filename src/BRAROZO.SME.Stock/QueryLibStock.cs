using System;
using BRAROZO.Core.DataAccess;
using System.Data.OleDb;
using System.Data;

namespace BRAROZO.SME.Stock
{
	/// <summary>
	/// Summary description for QueryLibStock.
	/// </summary>
	class QueryLibStock
	{
		/// <summary>
		/// Every member is static. This constructor is never needed to call them.
		/// </summary>
		public QueryLibStock()
		{
		}

		#region data retrieval queries
		/// <summary>
		/// Select all stock records
		/// </summary>
		/// <param name="connectBroker">The string for connecting to the broker</param>
		public static OleDbDataReader SelectStock(string connectBroker)
		{
			OleDbDataReader dataReader;

			// create a command object
			OleDbCommand command = new OleDbCommand();

			// set command type
			command.CommandType = CommandType.Text;

			// set command string
			command.CommandText = Resource.SelectStockAll;
			dataReader   =  dataLayer.ExecuteOLEReader(connectBroker,command);
			if (dataReader == null){return null;}
			// A FieldCount of 0 means the command produced no result set. The reader is closed
			// here so it does not hold the connection, and null is returned.
			if (dataReader.FieldCount <= 0)
			{
				// close the datareader
				if ((dataReader != null) && (!dataReader.IsClosed))
					dataReader.Close();
				return null;
			}
			else
			{
				return dataReader;
			}
		}

		/// <summary>
		/// Select stock records belonging to a particular main supplier
		/// </summary>
		/// <param name="connectBroker">The string for connecting to the broker</param>
		/// <param name="nMainSupplierID">The ID of the supplier</param>
		public static OleDbDataReader SelectStockMain(string connectBroker, int nMainSupplierID)
		{
			OleDbDataReader dataReader;

			// create a command object
			OleDbCommand command = new OleDbCommand();

			// set command type
			command.CommandType = CommandType.Text;

			// set command string
			command.CommandText = Resource.SelectStockByMainSupplier;
			command.Parameters.Add(Resource.paramContactID, nMainSupplierID.ToString());
			dataReader   =  dataLayer.ExecuteOLEReader(connectBroker, command);
			if (dataReader == null){return null;}
			if (dataReader.FieldCount <= 0)
			{
				// close the datareader
				if ((dataReader != null) && (!dataReader.IsClosed))
					dataReader.Close();
				return null;
			}
			else
			{
				return dataReader;
			}
		}

		/// <summary>
		/// Select stock records belonging to a particular alternative supplier
		/// </summary>
		/// <param name="connectBroker">The string for connecting to the broker</param>
		/// <param name="nAltSupplierID">The ID of the supplier</param>
		public static OleDbDataReader SelectStockAlt(string connectBroker, int nAltSupplierID)
		{
			OleDbDataReader dataReader;

			// create a command object
			OleDbCommand command = new OleDbCommand();

			// set command type
			command.CommandType = CommandType.Text;

			// set command string
			command.CommandText = Resource.SelectStockByAltSupplier;
			command.Parameters.Add(Resource.paramContactID, nAltSupplierID.ToString());
			dataReader   =  dataLayer.ExecuteOLEReader(connectBroker, command);
			if (dataReader == null){return null;}
			if (dataReader.FieldCount <= 0)
			{
				// close the datareader
				if ((dataReader != null) && (!dataReader.IsClosed))
					dataReader.Close();
				return null;
			}
			else
			{
				return dataReader;
			}
		}

		/// <summary>
		/// Select stock records belonging to a particular nominal code
		/// </summary>
		/// <param name="connectBroker">The string for connecting to the broker</param>
		/// <param name="nNominalID">The ID of the nominal code</param>
		public static OleDbDataReader SelectStockType(string connectBroker, int nNominalID)
		{
			OleDbDataReader dataReader;

			// create a command object
			OleDbCommand command = new OleDbCommand();

			// set command type
			command.CommandType = CommandType.Text;

			// set command string
			command.CommandText = Resource.SelectStockByType;
			command.Parameters.Add(Resource.paramNominalID, nNominalID.ToString());
			dataReader   =  dataLayer.ExecuteOLEReader(connectBroker, command);
			if (dataReader == null){return null;}
			if (dataReader.FieldCount <= 0)
			{
				// close the datareader
				if ((dataReader != null) && (!dataReader.IsClosed))
					dataReader.Close();
				return null;
			}
			else
			{
				return dataReader;
			}
		}

		
		/// <summary>
		/// Select details of a particular stock item
		/// </summary>
		/// <param name="connectBroker">The string for connecting to the broker</param>
		/// <param name="nStockID">The ID of the stock</param>
		public static OleDbDataReader SelectStockItem(string connectBroker, int nStockID)
		{
			OleDbDataReader dataReader;

			// create a command object
			OleDbCommand command = new OleDbCommand();

			// set command type
			command.CommandType = CommandType.Text;

			// set command string
			command.CommandText = Resource.SelectStockItem;
			command.Parameters.Add(Resource.paramStockID, nStockID.ToString());
			dataReader   =  dataLayer.ExecuteOLEReader(connectBroker, command);
			if (dataReader == null){return null;}
			if (dataReader.FieldCount <= 0)
			{
				// close the datareader
				if ((dataReader != null) && (!dataReader.IsClosed))
					dataReader.Close();
				return null;
			}
			else
			{
				return dataReader;
			}
		}
		
		/// <summary>
		/// Select all bin records
		/// </summary>
		/// <param name="connectBroker">The string for connecting to the broker</param>
		public static OleDbDataReader SelectBins(string connectBroker)
		{
			OleDbDataReader dataReader;

			// create a command object
			OleDbCommand command = new OleDbCommand();

			// set command type
			command.CommandType = CommandType.Text;

			// set command string
			command.CommandText = Resource.SelectBinAll;
			dataReader   =  dataLayer.ExecuteOLEReader(connectBroker,command);
			if (dataReader == null){return null;}
			if (dataReader.FieldCount <= 0)
			{
				// close the datareader
				if ((dataReader != null) && (!dataReader.IsClosed))
					dataReader.Close();
				return null;
			}
			else
			{
				return dataReader;
			}
		}

		/// <summary>
		/// Selects details of a particular bin
		/// </summary>
		/// <param name="connectBroker">The string for connecting to the broker</param>
		/// <param name="nBinID">The ID of the bin</param>
		public static OleDbDataReader SelectBin(string connectBroker,int nBinID)
		{

			OleDbDataReader dataReader;

			// create a command object
			OleDbCommand command = new OleDbCommand();

			// set command type
			command.CommandType = CommandType.Text;

			// set command string
			command.CommandText = Resource.SelectBin;
			command.Parameters.Add(Resource.paramBinID, nBinID.ToString());
			dataReader   =  dataLayer.ExecuteOLEReader(connectBroker,command);
			if (dataReader == null){return null;}
			if (dataReader.FieldCount <= 0)
			{
				// close the datareader
				if ((dataReader != null) && (!dataReader.IsClosed))
					dataReader.Close();
				return null;
			}
			else
			{
				return dataReader;
			}

		}

		/// <summary>
		/// Select bin records belonging to a particular warehouse
		/// </summary>
		/// <param name="connectBroker">The string for connecting to the broker</param>
		/// <param name="nWarehouseID">The ID of the warehouse</param>
		public static OleDbDataReader SelectBins(string connectBroker, int nWarehouseID)
		{
			OleDbDataReader dataReader;

			// create a command object
			OleDbCommand command = new OleDbCommand();

			// set command type
			command.CommandType = CommandType.Text;

			// set command string
			command.CommandText = Resource.SelectBinByWarehouse;
			// This ID is added as an int, while most other selects here send their IDs as strings.
			command.Parameters.Add(Resource.paramWarehouseID, nWarehouseID);
			dataReader   =  dataLayer.ExecuteOLEReader(connectBroker,command);
			if (dataReader == null){return null;}
			if (dataReader.FieldCount <= 0)
			{
				// close the datareader
				if ((dataReader != null) && (!dataReader.IsClosed))
					dataReader.Close();
				return null;
			}
			else
			{
				return dataReader;
			}
		}

		/// <summary>
		/// Selects all warehouses
		/// </summary>
		/// <param name="connectBroker">The string for connecting to the broker</param>
		public static OleDbDataReader SelectWarehouse(string connectBroker)
		{
			OleDbDataReader dataReader;

			// create a command object
			OleDbCommand command = new OleDbCommand();

			// set command type
			command.CommandType = CommandType.Text;

			// set command string
			command.CommandText = Resource.SelectWarehouseAll;
			dataReader   =  dataLayer.ExecuteOLEReader(connectBroker,command);
			if (dataReader == null){return null;}
			if (dataReader.FieldCount <= 0)
			{
				// close the datareader
				if ((dataReader != null) && (!dataReader.IsClosed))
					dataReader.Close();
				return null;
			}
			else
			{
				return dataReader;
			}
		}

		/// <summary>
		/// Select details of a warehouse
		/// </summary>
		/// <param name="connectBroker">The string for connecting to the broker</param>
		/// <param name="nWarehouseID">The ID of the warehouse</param>
		public static OleDbDataReader SelectWarehouse(string connectBroker, int nWarehouseID)
		{
			OleDbDataReader dataReader;

			// create a command object
			OleDbCommand command = new OleDbCommand();

			// set command type
			command.CommandType = CommandType.Text;

			// set command string
			command.CommandText = Resource.SelectWarehouse;
			command.Parameters.Add(Resource.paramWarehouseID, nWarehouseID.ToString());
			dataReader   =  dataLayer.ExecuteOLEReader(connectBroker, command);
			if (dataReader == null){return null;}
			if (dataReader.FieldCount <= 0)
			{
				// close the datareader
				if ((dataReader != null) && (!dataReader.IsClosed))
					dataReader.Close();
				return null;
			}
			else
			{
				return dataReader;
			}
		}

		/// <summary>
		/// Selects list of stock items stored in a bin
		/// </summary>
		/// <param name="connectBroker">The string for connecting to the broker</param>
		/// <param name="nBinID">The ID of the bin</param>
		public static OleDbDataReader SelectStockItemPresenceByBinID(string connectBroker, int nBinID)
		{
			OleDbDataReader dataReader;

			// create a command object
			OleDbCommand command = new OleDbCommand();

			// set command type
			command.CommandType = CommandType.Text;

			// set command string
			command.CommandText = Resource.SelectStockItemPresenceByBinID;
			command.Parameters.Add(Resource.paramBinID, nBinID.ToString());
			dataReader   =  dataLayer.ExecuteOLEReader(connectBroker, command);
			if (dataReader == null){return null;}
			if (dataReader.FieldCount <= 0)
			{
				// close the datareader
				if ((dataReader != null) && (!dataReader.IsClosed))
					dataReader.Close();
				return null;
			}
			else
			{
				return dataReader;
			}
		}

		/// <summary>
		/// Selects stock levels information of a particular bin
		/// </summary>
		/// <param name="connectBroker">The string for connecting to the broker</param>
		/// <param name="nBinID">The ID of the bin</param>
		public static OleDbDataReader SelectStockLevelsByBinID(string connectBroker, int nBinID)
		{
			OleDbDataReader dataReader;

			// create a command object
			OleDbCommand command = new OleDbCommand();

			// set command type
			command.CommandType = CommandType.Text;

			// set command string
			command.CommandText = Resource.SelectStockLevelsByBin;
			command.Parameters.Add(Resource.paramBinID, nBinID.ToString());
			dataReader   =  dataLayer.ExecuteOLEReader(connectBroker, command);
			if (dataReader == null){return null;}
			if (dataReader.FieldCount <= 0)
			{
				// close the datareader
				if ((dataReader != null) && (!dataReader.IsClosed))
					dataReader.Close();
				return null;
			}
			else
			{
				return dataReader;
			}
		}

		/// <summary>
		/// Selects bin items information of a particular stock item
		/// </summary>
		/// <param name="connectBroker">The connection string</param>
		/// <param name="nStockID">The ID of the stock item</param>
		public static OleDbDataReader SelectStockLevelsByStockID(string connectBroker, int nStockID)
		{
			OleDbDataReader dataReader;

			// create a command object
			OleDbCommand command = new OleDbCommand();

			// set command type
			command.CommandType = CommandType.Text;

			// set command string
			command.CommandText = Resource.SelectStockLevelsByStock;
			// This stock ID is sent as an int, unlike the string IDs used by most neighbouring
			// selects.
			command.Parameters.Add(Resource.paramStockID, nStockID);
			dataReader   =  dataLayer.ExecuteOLEReader(connectBroker, command);
			if (dataReader == null){return null;}
			if (dataReader.FieldCount <= 0)
			{
				// close the datareader
				if ((dataReader != null) && (!dataReader.IsClosed))
					dataReader.Close();
				return null;
			}
			else
			{
				return dataReader;
			}
		}

		/// <summary>
		/// Selects stock levels information of a particular stock item from a particular bin
		/// </summary>
		/// <param name="connectBroker">The connection string</param>
		/// <param name="nBinID">The ID of the bin</param>
		/// <param name="nStockID">The ID of the stock item</param>
		public static OleDbDataReader SelectStockLevels(string connectBroker, int nBinID, int nStockID)
		{
			// Passing a null connection and transaction makes the overload below fall back to
			// connecting with connectBroker.
			return SelectStockLevels(null, null, connectBroker, nBinID, nStockID);
		}

		/// <summary>
		/// Selects stock levels information of a particular stock item from a particular bin
		/// </summary>
		/// <param name="oleConnection">An open connection to use, or null to connect with the connection string</param>
		/// <param name="oleTransaction">The transaction to run the command in</param>
		/// <param name="connectBroker">The connection string</param>
		/// <param name="nBinID">The ID of the bin</param>
		/// <param name="nStockID">The ID of the stock item</param>
		public static OleDbDataReader SelectStockLevels(OleDbConnection oleConnection, OleDbTransaction oleTransaction, string connectBroker, int nBinID, int nStockID)
		{
			OleDbDataReader dataReader;

			// create a command object
			OleDbCommand command = new OleDbCommand();

			// set command type
			command.CommandType = CommandType.Text;

			// set command string
			command.CommandText = Resource.SelectStockLevels;

			command.Connection = oleConnection;
			command.Transaction = oleTransaction;

			// OleDb binds parameters by position, not by name, so this order (stock, then bin) has
			// to match the placeholders in Resource.SelectStockLevels.
			command.Parameters.Add(Resource.paramStockID, nStockID.ToString());
			command.Parameters.Add(Resource.paramBinID, nBinID.ToString());

			// With a caller's connection the command runs on it and inside the caller's
			// transaction. Otherwise the reader opens its own connection from connectBroker.
			if (command.Connection != null)
				dataReader = dataLayer.ExecuteOLEReader(command);
			else
				dataReader = dataLayer.ExecuteOLEReader(connectBroker,command);

			if (dataReader == null){return null;}
			if (dataReader.FieldCount <= 0)
			{
				// close the datareader
				if ((dataReader != null) && (!dataReader.IsClosed))
					dataReader.Close();
				return null;
			}
			else
			{
				return dataReader;
			}
		}

		/// <summary>
		/// Save the stock levels information of a particular stock item in a particular bin
		/// </summary>
		/// <param name="connectBroker">The connection string</param>
		/// <param name="newRecord">Indicates a new record is being added rather than an existing updated</param>
		/// <param name="nBinID">The ID of the bin</param>
		/// <param name="nStockID">The ID of the stock item</param>
		/// <param name="nCurrentLevel">The current level of stock in the bin</param>
		/// <param name="nMinLevel">The minimum level of stock in the bin</param>
		/// <param name="nMaxLevel">The maximum level of stock in the bin</param>
		/// <param name="nReorderLevel">The value which triggers to warn of a low level of stock</param>
		/// <param name="nLeadTime">The lead time in days for supplier delivery</param>
		/// <param name="dQtyTP">Quantity of stock this period</param>
		/// <param name="dQtyTY">Quantity of stock this year</param>
		/// <param name="dQtyLY">Quantity of stock last year</param>
		/// <param name="dQtyAT">Quantity of stock all time</param>
		/// <param name="dToTP">Turnover of stock this period</param>
		/// <param name="dToTY">Turnover of stock this year</param>
		/// <param name="dToLY">Turnover of stock last year</param>
		/// <param name="dToAT">Turnover of stock all time</param>
		/// <param name="nPhysicalLevel">The physical / counted level</param>

		public static OleDbDataReader SaveStockLevels(string connectBroker, bool newRecord, int nBinID, int nStockID, double nCurrentLevel, double nMinLevel, double nMaxLevel, double nReorderLevel, int nLeadTime, double dQtyTP, double dQtyTY, double dQtyLY, double dQtyAT, double dToTP, double dToTY, double dToLY, double dToAT, int nPhysicalLevel)
		{
			OleDbDataReader dataReader;
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.Text;
			// OleDb binds by position. For an insert the bin and stock IDs come before the level
			// values; for an update they are added after them (see below). Each order has to match
			// its own SQL text.
			if (newRecord)
			{
				command.CommandText = Resource.InsertBinStock;
				command.Parameters.Add(Resource.paramBinID, nBinID.ToString());
				command.Parameters.Add(Resource.paramStockID, nStockID.ToString());
			}

			try
			{
				// Each number is sent as text formatted with the current culture. For example, 2.5
				// becomes "2,5" under a culture that uses a decimal comma.
				command.Parameters.Add(Resource.paramCurrentLevel, nCurrentLevel.ToString());
				command.Parameters.Add(Resource.paramMinLevel, nMinLevel.ToString());
				command.Parameters.Add(Resource.paramMaxLevel, nMaxLevel.ToString());
				command.Parameters.Add(Resource.paramPhysicalLevel, nPhysicalLevel.ToString());
				command.Parameters.Add(Resource.paramReorderLevel, nReorderLevel.ToString());
				command.Parameters.Add(Resource.paramLeadTime, nLeadTime.ToString());
				command.Parameters.Add(Resource.paramQtyTP, dQtyTP.ToString());
				command.Parameters.Add(Resource.paramQtyTY, dQtyTY.ToString());
				command.Parameters.Add(Resource.paramQtyLY, dQtyLY.ToString());
				command.Parameters.Add(Resource.paramQtyAT, dQtyAT.ToString());
				command.Parameters.Add(Resource.paramToTP, dToTP.ToString());
				command.Parameters.Add(Resource.paramToTY, dToTY.ToString());
				command.Parameters.Add(Resource.paramToLY, dToLY.ToString());
				command.Parameters.Add(Resource.paramToAT, dToAT.ToString());

				// For an update the bin and stock IDs are appended last, so they line up with
				// trailing key placeholders in Resource.UpdateBinStock.
				if (!newRecord)
				{
					command.CommandText = Resource.UpdateBinStock;
					command.Parameters.Add(Resource.paramBinID, nBinID.ToString());
					command.Parameters.Add(Resource.paramStockID, nStockID.ToString());
				}

				// The statement returns no rows, so the reader is closed at once. The returned
				// reference is either null or already closed, never open.
				dataReader = dataLayer.ExecuteOLEReader(connectBroker, command);
				if ((dataReader != null) && (!dataReader.IsClosed))
					dataReader.Close();
			}
			catch (Exception oEx)
			{

				// In this overload a failure is only written to the console and reported as a null
				// return, so the caller cannot tell a failure from a null reader.
				Console.WriteLine(oEx.Message);
				return null;
			}
			return dataReader;
		}

		/// <summary>
		/// Save the stock levels information of a particular stock item in a particular bin
		/// </summary>
		/// <param name="oleConnection">The open connection to use</param>
		/// <param name="oleTransaction">The transaction to run the command in</param>
		/// <param name="newRecord">Indicates a new record is being added rather than an existing updated</param>
		/// <param name="nBinID">The ID of the bin</param>
		/// <param name="nStockID">The ID of the stock item</param>
		/// <param name="nCurrentLevel">The current level of stock in the bin</param>
		/// <param name="nMinLevel">The minimum level of stock in the bin</param>
		/// <param name="nMaxLevel">The maximum level of stock in the bin</param>
		/// <param name="nReorderLevel">The value which triggers to warn of a low level of stock</param>
		/// <param name="nLeadTime">The lead time in days for supplier delivery</param>
		/// <param name="dQtyTP">Quantity of stock this period</param>
		/// <param name="dQtyTY">Quantity of stock this year</param>
		/// <param name="dQtyLY">Quantity of stock last year</param>
		/// <param name="dQtyAT">Quantity of stock all time</param>
		/// <param name="dToTP">Turnover of stock this period</param>
		/// <param name="dToTY">Turnover of stock this year</param>
		/// <param name="dToLY">Turnover of stock last year</param>
		/// <param name="dToAT">Turnover of stock all time</param>
		/// <param name="nPhysicalLevel">The physical / counted level</param>
		public static OleDbDataReader SaveStockLevels(System.Data.OleDb.OleDbConnection oleConnection, System.Data.OleDb.OleDbTransaction oleTransaction, bool newRecord, int nBinID, int nStockID, double nCurrentLevel, double nMinLevel, double nMaxLevel, double nReorderLevel, int nLeadTime, double dQtyTP, double dQtyTY, double dQtyLY, double dQtyAT, double dToTP, double dToTY, double dToLY, double dToAT, int nPhysicalLevel)
		{
			OleDbDataReader dataReader;
			OleDbCommand command = new OleDbCommand();
			command.Connection = oleConnection;
			command.Transaction = oleTransaction;

			command.CommandType = CommandType.Text;
			// Same positional rule as the connection-string overload: insert puts the keys first,
			// update puts them last.
			if (newRecord)
			{
				command.CommandText = Resource.InsertBinStock;
				command.Parameters.Add(Resource.paramBinID, nBinID.ToString());
				command.Parameters.Add(Resource.paramStockID, nStockID.ToString());
			}

			try
			{
				command.Parameters.Add(Resource.paramCurrentLevel, nCurrentLevel.ToString());
				command.Parameters.Add(Resource.paramMinLevel, nMinLevel.ToString());
				command.Parameters.Add(Resource.paramMaxLevel, nMaxLevel.ToString());
				command.Parameters.Add(Resource.paramPhysicalLevel, nPhysicalLevel.ToString());
				command.Parameters.Add(Resource.paramReorderLevel, nReorderLevel.ToString());
				command.Parameters.Add(Resource.paramLeadTime, nLeadTime.ToString());
				command.Parameters.Add(Resource.paramQtyTP, dQtyTP.ToString());
				command.Parameters.Add(Resource.paramQtyTY, dQtyTY.ToString());
				command.Parameters.Add(Resource.paramQtyLY, dQtyLY.ToString());
				command.Parameters.Add(Resource.paramQtyAT, dQtyAT.ToString());
				command.Parameters.Add(Resource.paramToTP, dToTP.ToString());
				command.Parameters.Add(Resource.paramToTY, dToTY.ToString());
				command.Parameters.Add(Resource.paramToLY, dToLY.ToString());
				command.Parameters.Add(Resource.paramToAT, dToAT.ToString());

				if (!newRecord)
				{
					command.CommandText = Resource.UpdateBinStock;
					command.Parameters.Add(Resource.paramBinID, nBinID.ToString());
					command.Parameters.Add(Resource.paramStockID, nStockID.ToString());
				}

				// Runs on the caller's connection and transaction, so nothing is committed here.
				// The caller decides whether to commit.
				dataReader = dataLayer.ExecuteOLEReader(command);
				if ((dataReader != null) && (!dataReader.IsClosed))
					dataReader.Close();
			}
			catch (Exception oEx)
			{
				// In this overload the exception propagates to the caller that owns the
				// transaction, unlike the connection-string overload, which returns null.
				Console.WriteLine(oEx.Message);
				throw oEx;
			}
			return dataReader;
		}

		#endregion

		#region stock trans info
		/// <summary>
		/// Saves the data relating to a particular stock transaction
		/// </summary>
		/// <param name="connectBroker">The connection string</param>
		/// <param name="TransDate">The date of the transaction</param>
		/// <param name="Reference">The invoice reference</param>
		/// <param name="BinID">The ID of the bin this stock is coming from / going to</param>
		/// <param name="StockID">The ID of the stock item this transaction refers to</param>
		/// <param name="Code">The stock code of the item</param>
		/// <param name="Description">The description of the stock item</param>
		/// <param name="BatchRef">The batch number relating to the items</param>
		/// <param name="Type">Is this a "SALE" or "PURCHASE"</param>
		/// <param name="Quantity">The amount of stock that is being moved</param>
		public static int SaveStockTrans(string connectBroker, DateTime TransDate, string Reference, int BinID, int StockID, string Code, string Description, string BatchRef, string Type, double Quantity, int nPeriodID)
		{

			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.Text;
			// The date is sent as the current culture's long date string, so any time of day in
			// TransDate is dropped.
			command.Parameters.Add(Resource.paramTransDate, TransDate.ToLongDateString());
			command.Parameters.Add(Resource.paramTransRef, Reference);
			command.Parameters.Add(Resource.paramBinID, BinID);
			command.Parameters.Add(Resource.paramStockID, StockID);
			command.Parameters.Add(Resource.paramTransCode, Code);
			command.Parameters.Add(Resource.paramTransDesc, Description);
			command.Parameters.Add(Resource.paramTransBatchRef, BatchRef);
			command.Parameters.Add(Resource.paramTransType, Type);
			// Parameters are positional, so this sequence must follow the column order in
			// Resource.InsertIntoStock.
			command.Parameters.Add(Resource.paramTransQuantity, Quantity);
			command.Parameters.Add(Resource.paramTransPeriodID, nPeriodID);
			// The last-change stamp is taken from the local clock at save time, not from
			// TransDate.
			command.Parameters.Add(Resource.paramTransLastChange, DateTime.Now.ToString());

			command.CommandText = Resource.InsertIntoStock;

			OleDbDataReader dataReader = dataLayer.ExecuteOLEReader(connectBroker, command);
			if ((dataReader != null) && (!dataReader.IsClosed))
				dataReader.Close();

			// Always returns -1 whatever the outcome. Failures surface only as exceptions from the
			// data layer.
			return -1;
		}

		/// <summary>
		/// Saves the data relating to a particular stock transaction
		/// </summary>
		/// <param name="oleConnection">The open connection to use</param>
		/// <param name="oleTransaction">The transaction to run the command in</param>
		/// <param name="TransDate">The date of the transaction</param>
		/// <param name="Reference">The invoice reference</param>
		/// <param name="BinID">The ID of the bin this stock is coming from / going to</param>
		/// <param name="StockID">The ID of the stock item this transaction refers to</param>
		/// <param name="Code">The stock code of the item</param>
		/// <param name="Description">The description of the stock item</param>
		/// <param name="BatchRef">The batch number relating to the items</param>
		/// <param name="Type">Is this a "SALE" or "PURCHASE"</param>
		/// <param name="Quantity">The amount of stock that is being moved</param>
		public static int SaveStockTrans(System.Data.OleDb.OleDbConnection oleConnection, System.Data.OleDb.OleDbTransaction oleTransaction, DateTime TransDate, string Reference, int BinID, int StockID, string Code, string Description, string BatchRef, string Type, double Quantity, int nPeriodID)
		{

			OleDbCommand command = new OleDbCommand();

			// Joins the caller's connection and transaction, so this insert commits or rolls back
			// with the rest of the caller's work.
			command.Connection = oleConnection;
			command.Transaction = oleTransaction;

			command.CommandType = CommandType.Text;
			command.Parameters.Add(Resource.paramTransDate, TransDate.ToLongDateString());
			command.Parameters.Add(Resource.paramTransRef, Reference);
			command.Parameters.Add(Resource.paramBinID, BinID);
			command.Parameters.Add(Resource.paramStockID, StockID);
			command.Parameters.Add(Resource.paramTransCode, Code);
			command.Parameters.Add(Resource.paramTransDesc, Description);
			command.Parameters.Add(Resource.paramTransBatchRef, BatchRef);
			command.Parameters.Add(Resource.paramTransType, Type);
			command.Parameters.Add(Resource.paramTransQuantity, Quantity);
			command.Parameters.Add(Resource.paramTransPeriodID, nPeriodID);
			command.Parameters.Add(Resource.paramTransLastChange, DateTime.Now.ToString());

			command.CommandText = Resource.InsertIntoStock;

			OleDbDataReader dataReader = dataLayer.ExecuteOLEReader(command);
			if ((dataReader != null) && (!dataReader.IsClosed))
				dataReader.Close();

			return -1;
		}

		/// <summary>
		/// Ages the stock turnover figures at period end
		/// </summary>
		/// <param name="connectBroker">The connection string</param>
		/// <param name="bYrEnd">Indicates the period end is also a year end</param>
		public static int AgeStockTurnoverFigures(string connectBroker, bool bYrEnd)
		{

			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.Text;
			// A single boolean is passed. The year-end choice is made inside the
			// Resource.StockPeriodEnd SQL, not here.
			command.Parameters.Add(Resource.paramStockYearEnd, bYrEnd);

			command.CommandText = Resource.StockPeriodEnd;

			OleDbDataReader dataReader = dataLayer.ExecuteOLEReader(connectBroker, command);
			if ((dataReader != null) && (!dataReader.IsClosed))
				dataReader.Close();

			// Always -1. The number of rows aged is not reported.
			return -1;
		}

		/// <summary>
		/// Select all stock transactions
		/// </summary>
		/// <param name="connectBroker">The connection string</param>
		public static OleDbDataReader SelectStockTransactions(string connectBroker)
		{
			OleDbDataReader dataReader;

			// create a command object
			OleDbCommand command = new OleDbCommand();

			// set command type
			command.CommandType = CommandType.Text;

			// set command string
			command.CommandText = Resource.SelectStockTransAll;
			dataReader   =  dataLayer.ExecuteOLEReader(connectBroker,command);
			if (dataReader == null){return null;}
			if (dataReader.FieldCount <= 0)
			{
				// close the datareader
				if ((dataReader != null) && (!dataReader.IsClosed))
					dataReader.Close();
				return null;
			}
			else
			{
				return dataReader;
			}
		}

		#endregion

		#region Stock info
		/// <summary>
		/// A stock ID of 0 means a new item: it is inserted and the new ID is returned. Any other
		/// ID updates that item and is returned unchanged. A return of 0 means the new ID could not
		/// be read back.
		/// </summary>
		public static int SaveStock(string connectBroker, int nStockID, string sStockCode, string sDesc
									, double dCost, double dSalePrice, int nNominalID, int nVATCode
									, string sLocation, string sCategory, int nUnitCode
									, int nMainSuppID, int nAltSuppID, int nDPPrices, int nDPQuantity )
		{

			OleDbCommand command = new OleDbCommand();

			#region assign params
			command.CommandType = CommandType.Text;
			// Positional binding: these must follow the placeholder order of Resource.InsertStock,
			// and for an update the stock ID added further down must be the final placeholder.
			command.Parameters.Add(Resource.paramStockCode, sStockCode);
			command.Parameters.Add(Resource.paramDescription, sDesc);
			command.Parameters.Add(Resource.paramCost, dCost.ToString());
			command.Parameters.Add(Resource.paramSalePrice, dSalePrice.ToString());
			command.Parameters.Add(Resource.paramNominalID, nNominalID.ToString());
			command.Parameters.Add(Resource.paramVATCode, nVATCode.ToString());
			command.Parameters.Add(Resource.paramLocation, sLocation);
			command.Parameters.Add(Resource.paramCategory, sCategory);
			command.Parameters.Add(Resource.paramUnitCode, nUnitCode);
			command.Parameters.Add(Resource.paramMainSupplier, nMainSuppID.ToString());
			command.Parameters.Add(Resource.paramAltSupplier, nAltSuppID.ToString());
			command.Parameters.Add(Resource.paramDPPrices, nDPPrices.ToString());
			command.Parameters.Add(Resource.paramDPQuantity, nDPQuantity.ToString());
			#endregion

			if (nStockID == 0)
			{
				command.CommandText = Resource.InsertStock;
			}
			else
			{
				// The key is appended after all the field values, matching a trailing key
				// placeholder in Resource.UpdateStock.
				command.Parameters.Add(Resource.paramStockID, nStockID);
				command.CommandText = Resource.UpdateStock;
			}

			OleDbDataReader dataReader = dataLayer.ExecuteOLEReader(connectBroker, command);
			if ((dataReader != null) && (!dataReader.IsClosed))
				dataReader.Close();

			if (nStockID == 0)
			{
				// The same command object is reused, so every parameter added above is still
				// attached when the max-ID query runs.
				command.CommandText = Resource.SelectMaxStock;
				dataReader  = dataLayer.ExecuteOLEReader(connectBroker, command);
				if (dataReader != null)
				{
					// No row means the highest ID could not be read, so 0 is returned to signal
					// failure.
					if (!dataReader.Read())
					{
						if ((dataReader != null) && (!dataReader.IsClosed))
							dataReader.Close();
						return 0;
					}
					int nNewStockID = 0;
					// Parses through a string, so a null or non-numeric value in this column
					// throws a FormatException instead of returning 0.
					nNewStockID = int.Parse(dataReader[Resource.MaxStock].ToString());
					if ((dataReader != null) && (!dataReader.IsClosed))
						dataReader.Close();

					nStockID = nNewStockID;
				}
				else
				{
					return 0;
				}
			}
			return nStockID;
		}

		/// <summary>
		/// Unlike SaveStockLevels, this adds the stock and bin IDs first for both insert and
		/// update, and passes integer levels.
		/// </summary>
		public static int SaveBinStock(string connectBroker, bool newItem, int nStockID, int nBinID, int nCurrentLevel, int nMinLevel, int nMaxLevel, int nReorderLevel, int nLeadTime, int nQtyTP, int nQtyTY, int nQtyLY, int nQtyAT, int nToTP, int nToTY, int nToLY, int nToAT, int nPhysicalLevel)
		{
			OleDbDataReader dataReader;
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.Text;

			command.Parameters.Add(Resource.paramStockID, nStockID.ToString());
			command.Parameters.Add(Resource.paramBinID, nBinID.ToString());
			command.Parameters.Add(Resource.paramCurrentLevel, nCurrentLevel.ToString());
			command.Parameters.Add(Resource.paramMinLevel, nMinLevel.ToString());
			command.Parameters.Add(Resource.paramMaxLevel, nMaxLevel.ToString());
			command.Parameters.Add(Resource.paramReorderLevel, nReorderLevel.ToString());
			command.Parameters.Add(Resource.paramLeadTime, nLeadTime.ToString());
			command.Parameters.Add(Resource.paramQtyTP, nQtyTP.ToString());
			command.Parameters.Add(Resource.paramQtyTY, nQtyTY.ToString());
			command.Parameters.Add(Resource.paramQtyLY, nQtyLY.ToString());
			// This one value is added as an int rather than a string. Every other value here is
			// sent as text.
			command.Parameters.Add(Resource.paramQtyAT, nQtyAT);
			command.Parameters.Add(Resource.paramToTP, nToTP.ToString());
			command.Parameters.Add(Resource.paramToTY, nToTY.ToString());
			command.Parameters.Add(Resource.paramToLY, nToLY.ToString());
			command.Parameters.Add(Resource.paramToAT, nToAT.ToString());
			command.Parameters.Add(Resource.paramPhysicalLevel, nPhysicalLevel.ToString());

			if (newItem)
				command.CommandText = Resource.InsertBinStock;
			else
				command.CommandText = Resource.UpdateBinStock;

			// Returns -1 when the call produced a result set and 0 when it did not or the reader
			// was null. Either way the reader is closed before returning.
			dataReader   =  dataLayer.ExecuteOLEReader(connectBroker,command);
			if (dataReader == null){return 0;}
			if (dataReader.FieldCount <= 0)
			{
				// close the datareader
				if ((dataReader != null) && (!dataReader.IsClosed))
					dataReader.Close();
				return 0;
			}
			else
			{
				// close the datareader
				if ((dataReader != null) && (!dataReader.IsClosed))
					dataReader.Close();
				return -1;
			}
		}

		/// <summary>
		/// A bin ID of 0 inserts a new bin and returns its ID, read back as the highest bin ID. Any
		/// other ID updates that bin. A return of 0 means the new ID could not be read back.
		/// </summary>
		public static int SaveBin(string connectBroker, int nBinID, string sDesc, int nWarehouseID)
		{
			OleDbDataReader dataReader;
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.Text;

			command.Parameters.Add(Resource.paramDescription, sDesc);
			command.Parameters.Add(Resource.paramWarehouseID, nWarehouseID);

			if (nBinID == 0)
			{
				command.CommandText = Resource.InsertIntoBin;
			}
			else
			{
				// The bin ID is appended after the description and warehouse, matching the
				// placeholder order in Resource.UpdateBin.
				command.Parameters.Add(Resource.paramBinID, nBinID);
				command.CommandText = Resource.UpdateBin;
			}

			dataReader = dataLayer.ExecuteOLEReader(connectBroker, command);
			if (nBinID == 0)
			{
				// The command still carries the description and warehouse parameters from the
				// insert when the max-ID query runs.
				command.CommandText = Resource.SelectMaxBin;
				dataReader  = dataLayer.ExecuteOLEReader(connectBroker, command);
				if (dataReader != null)
				{
					if (!dataReader.Read())
					{
						if ((dataReader != null) && (!dataReader.IsClosed))
							dataReader.Close();
						return 0;
					}
					int nNewBinID = 0;
					// A null or non-numeric max value throws here instead of returning 0.
					nNewBinID = int.Parse(dataReader[Resource.MaxBin].ToString());
					if ((dataReader != null) && (!dataReader.IsClosed))
						dataReader.Close();

					nBinID = nNewBinID;
				}
				else
				{
					return 0;
				}
			}

			return nBinID;
		}

		/// <summary>
		/// A warehouse ID of 0 inserts a new warehouse and returns its ID, read back as the highest
		/// warehouse ID. Any other ID updates that warehouse.
		/// </summary>
		public static int SaveWarehouse(string connectBroker, int nWarehouseID, string sDesc)
		{
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.Text;

			command.Parameters.Add(Resource.paramDescription, sDesc);

			if (nWarehouseID == 0)
			{
				command.CommandText = Resource.InsertIntoWarehouse;
			}
			else
			{
				// The key is added after the description, matching the placeholder order of
				// Resource.UpdateWarehouse.
				command.Parameters.Add(Resource.paramWarehouseID, nWarehouseID.ToString());
				command.CommandText = Resource.UpdateWarehouse;
			}

			OleDbDataReader dataReader = dataLayer.ExecuteOLEReader(connectBroker, command);
			if (nWarehouseID == 0)
			{
				command.CommandText = Resource.SelectMaxWarehouse;
				dataReader  = dataLayer.ExecuteOLEReader(connectBroker, command);
				if (dataReader != null)
				{
					
					// not nessarily a read error, this may mean there are no warehouses in the database
					if(dataReader.Read())
					{
						int nNewWarehouseID = 0;
						nNewWarehouseID = int.Parse(dataReader[Resource.MaxWarehouse].ToString());
						if ((dataReader != null) && (!dataReader.IsClosed))
							dataReader.Close();
						nWarehouseID = nNewWarehouseID;
					}
					else
					{
						// close the reader
						if ((dataReader != null) && (!dataReader.IsClosed))
							dataReader.Close();

						// An empty read here yields 0, the same value returned when the reader
						// itself is null.
						nWarehouseID = 0;
					}

				}
				else
				{
					return 0;
				}
			}


			return nWarehouseID;
		}

		/// <summary>
		/// Always returns -1. Whether a row was actually deleted is not reported.
		/// </summary>
		public static int DeleteStock(string connectBroker, int StockID)
		{
			OleDbDataReader dataReader;
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.Text;
			command.CommandText = Resource.DeleteStockRecord;
			command.Parameters.Add(Resource.paramStockID, StockID);
			dataReader = dataLayer.ExecuteOLEReader(connectBroker, command);
			if ((dataReader != null) && (!dataReader.IsClosed))
				dataReader.Close();

			return -1;
		}

		public static int DeleteBin(string connectBroker, int BinID)
		{

			OleDbDataReader dataReader;
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.Text;
			command.CommandText = Resource.DeleteBin;
			command.Parameters.Add(Resource.paramBinID, BinID);
			dataReader = dataLayer.ExecuteOLEReader(connectBroker, command);
			if ((dataReader != null) && (!dataReader.IsClosed))
				dataReader.Close();

			return -1;
		}


		public static int DeleteWarehouse(string connectBroker, int WarehouseID)
		{

			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.Text;
			command.CommandText = Resource.DeleteWarehouse;
			command.Parameters.Add(Resource.paramWarehouseID, WarehouseID);
			OleDbDataReader dataReader = dataLayer.ExecuteOLEReader(connectBroker, command);
			if ((dataReader != null) && (!dataReader.IsClosed))
				dataReader.Close();

			return -1;
		}

		/// <summary>
		/// Deletes a particular stock item from a given bin
		/// </summary>
		/// <param name="connectBroker">The connection string</param>
		/// <param name="BinID">The ID of the bin the item is to be removed from</param>
		/// <param name="StockID">The ID of the stock item</param>
		public static int DeleteStockLevel(string connectBroker, int BinID, int StockID)
		{
			OleDbDataReader dataReader;
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.Text;
			command.CommandText = Resource.DeleteStockLevel;
			// Stock ID first, then bin ID, to match the positional placeholders in
			// Resource.DeleteStockLevel.
			command.Parameters.Add(Resource.paramStockID, StockID);
			command.Parameters.Add(Resource.paramBinID, BinID);
			dataReader = dataLayer.ExecuteOLEReader(connectBroker, command);
			if ((dataReader != null) && (!dataReader.IsClosed))
				dataReader.Close();

			return -1;
		}

		/// <summary>
		/// Saves a narrative item into the stock narratives table
		/// </summary>
		/// <param name="connectString">The connection string</param>
		/// <param name="StockID">The item ID the narrative refers to</param>
		/// <param name="narrTitle">The title of the narrative</param>
		/// <param name="narrBody">The body of the narrative</param>
		public static int SaveNarrative(string connectString, int StockID, string narrTitle, string narrBody)
		{

			OleDbDataReader dataReader;
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.Text;
			// Literal parameter names; OleDb still binds them by position, so this order must
			// match Resource.InsertNarrative.
			command.Parameters.Add("psTitle", narrTitle.ToString());
			command.Parameters.Add("psBody", narrBody.ToString());
			command.Parameters.Add("pnStockID", StockID.ToString());
			// The stamp is the local long date plus long time as one culture-formatted string. For
			// example, with an English culture it looks like "Monday, 3 March 2025 14:05:09".
			command.Parameters.Add("pdtDateStamp", System.DateTime.Now.ToLongDateString() + " " + System.DateTime.Now.ToLongTimeString());
			
			command.CommandText = Resource.InsertNarrative;
			dataReader = dataLayer.ExecuteOLEReader(connectString, command);
			if ((dataReader!=null) && (!dataReader.IsClosed))
				dataReader.Close();
			return -1;
		}

		/// <summary>
		/// Selects all of the narratives belonging to a given stock item
		/// </summary>
		/// <param name="connectString">The connection string</param>
		/// <param name="StockID">Stock Item ID</param>
		public static OleDbDataReader SelectNarratives(string connectString, int StockID)
		{
			OleDbDataReader dataReader;

			// create a command object
			OleDbCommand command = new OleDbCommand();

			// set command type
			command.CommandType = CommandType.Text;

			// set command string
			command.CommandText = Resource.SelectNarrative;
			command.Parameters.Add("pnStockID", StockID.ToString());

			dataReader   =  dataLayer.ExecuteOLEReader(connectString,command);

			// return the reader if there are any entries
			if (dataReader != null)
			{
				// Unlike the other selects, this checks HasRows, so an item with no narratives
				// gives null rather than an empty open reader.
				if (dataReader.HasRows)
				{
					// The caller takes ownership of the open reader and must close it.
					return dataReader;
				}
				else
				{
					if ((dataReader != null) && (!dataReader.IsClosed))
						dataReader.Close();
					return null;
				}
			}
			else
			{
				return null;
			}
		}


		/// <summary>
		/// Writes one audit row. The bin is passed as text rather than as an ID. Always returns -1.
		/// </summary>
		public static int SaveStockAudit(string connectBroker, DateTime TransDate, string Reference, string Bin, string Code, string Description, string BatchRef, string Type, double Quantity)
		{

			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.Text;
			// Only the long date part of TransDate is stored.
			command.Parameters.Add(Resource.paramTransDate, TransDate.ToLongDateString());
			command.Parameters.Add(Resource.paramAuditRef, Reference);
			command.Parameters.Add(Resource.paramAuditBin, Bin);
			command.Parameters.Add(Resource.paramAuditCode, Code);
			command.Parameters.Add(Resource.paramAuditDesc, Description);
			command.Parameters.Add(Resource.paramAuditBatchRef, BatchRef);
			command.Parameters.Add(Resource.paramAuditType, Type);
			// Positional binding: this order must match the placeholders in Resource.AuditStock.
			command.Parameters.Add(Resource.paramAuditQuantity, Quantity);

			command.CommandText = Resource.AuditStock;
			OleDbDataReader dataReader = dataLayer.ExecuteOLEReader(connectBroker, command);
			if ((dataReader != null) && (!dataReader.IsClosed))
				dataReader.Close();

			return -1;
		}


		/// <summary>
		/// Runs on the caller's connection and transaction, so the audit row commits or rolls back
		/// together with the stock change it records.
		/// </summary>
		public static int SaveStockAudit(System.Data.OleDb.OleDbConnection oleConnection, System.Data.OleDb.OleDbTransaction oleTransaction, DateTime TransDate, string Reference, string Bin, string Code, string Description, string BatchRef, string Type, double Quantity)
		{

			OleDbCommand command = new OleDbCommand();
			command.Connection = oleConnection;
			command.Transaction = oleTransaction;
			command.CommandType = CommandType.Text;
			command.Parameters.Add(Resource.paramTransDate, TransDate.ToLongDateString());
			command.Parameters.Add(Resource.paramAuditRef, Reference);
			command.Parameters.Add(Resource.paramAuditBin, Bin);
			command.Parameters.Add(Resource.paramAuditCode, Code);
			command.Parameters.Add(Resource.paramAuditDesc, Description);
			command.Parameters.Add(Resource.paramAuditBatchRef, BatchRef);
			command.Parameters.Add(Resource.paramAuditType, Type);
			command.Parameters.Add(Resource.paramAuditQuantity, Quantity);

			command.CommandText = Resource.AuditStock;
			OleDbDataReader dataReader = dataLayer.ExecuteOLEReader(command);
			if ((dataReader != null) && (!dataReader.IsClosed))
				dataReader.Close();

			return -1;
		}
		#endregion
	}
}
