/*
 * Builds OleDb commands for stored procedures that read and write VAT transactions, VAT drafts,
 * nominal codes, nominal-ledger entries, journal narratives and trial balances. Each method fills
 * a new stored-procedure OleDbCommand, takes its procedure name and parameter names from Resource
 * (narrative parameter names come from cNarrative), and runs it through
 * BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader. Read methods return an open OleDbDataReader,
 * or null when there is no reader or it has no columns. Report methods return an unfilled
 * OleDbDataAdapter bound to a fresh connection. Save methods run the command, then either return a
 * status code or run a second query to get a generated key.
 */
using System;
using System.Data;
using System.Data.OleDb;

namespace BRAROZO.SME.Ledger
{
	/// <summary>
	/// Contains all query strings for the Ledger class.
	/// </summary>
	internal class QueryLibLedger
	{
		#region Constructors
		/// <summary>
		/// Has no body. Every other member is static, so an instance has no state and all calls go
		/// through the class name.
		/// </summary>
		public QueryLibLedger()
		{
		}
		#endregion

		#region VAT Ledger methods
		
		#region VAT Ledger
		/// <summary>
		/// Getvat
		/// </summary>
		/// <param name="connectBroker"></param>
		/// <param name="bVatDraft">bool</param>
		/// <param name="IncludeOutOfScope"></param>
		/// <returns></returns>
		public static OleDbDataReader SelectVatTrans(string connectBroker, bool bVatDraft, bool IncludeOutOfScope)
		{
			// Reads every VAT draft row or every VAT transaction row, with no filter parameters.
			// Returns an open reader, or null.
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.StoredProcedure;
			command.CommandText = "";

			// The two flags pick one of four procedures. bVatDraft chooses the draft table over
			// the transaction table, and IncludeOutOfScope chooses the Including9 variant. For
			// example, false and true select SelectVatTransAllIncluding9.
			if (bVatDraft == true)
				if( IncludeOutOfScope )
					command.CommandText = Resource.SelectVatDraftAllIncluding9;
				else
					command.CommandText = Resource.SelectVatDraftAll;
			else
				if( IncludeOutOfScope )
					command.CommandText = Resource.SelectVatTransAllIncluding9;
				else
					command.CommandText = Resource.SelectVatTransAll;

			// This overload opens its own connection from the connection string; the connection is
			// owned by the reader that comes back.
			OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectBroker, command);

			// A reader with no columns is closed here and reported as null. Callers therefore test
			// for null, and must close any non-null reader they get back, because that reader
			// still holds its connection. The same check ends every reader method below.
			if(reader!=null)
				if (reader.FieldCount <= 0)
				{
					if (reader != null && !reader.IsClosed)
					{
						reader.Close(); 
					}
					return null;  // we need to return the connection

				}
				else
				{
					return reader;
				}
			else
				return null;
		}

		/// <summary>
		/// GetVatTrans
		/// </summary>
		/// <param name="connectBroker"></param>
		/// <param name="bVatDraft">bool</param>
		/// <param name="nInvoiceID">int</param>
		/// <param name="bInvoiceID">bool</param>
		/// <returns></returns>
		public static OleDbDataReader SelectVatTrans(string connectBroker, bool bVatDraft, int nInvoiceID, bool bInvoiceID)
		{
			// Passes null for both connection and transaction, so the invoice branch of the full
			// overload opens its own connection from connectBroker.
			return SelectVatTrans(connectBroker, null, null, bVatDraft, nInvoiceID, bInvoiceID);
		}

		/// <summary>
		/// GetVatTrans
		/// </summary>
		/// <param name="connectBroker"></param>
		/// <param name="oleConnection"></param>
		/// <param name="oleTransaction"></param>
		/// <param name="bVatDraft">bool</param>
		/// <param name="nInvoiceID">int</param>
		/// <param name="bInvoiceID">bool</param>
		/// <returns></returns>
		public static OleDbDataReader SelectVatTrans(string connectBroker, OleDbConnection oleConnection, OleDbTransaction oleTransaction, bool bVatDraft, int nInvoiceID, bool bInvoiceID)
		{
			// Defaults bUnallocated to false, so a non-draft invoice lookup runs
			// SelectVatTransByInvoiceID and not SelectVatTransUC.
			return SelectVatTrans(connectBroker, oleConnection, oleTransaction, bVatDraft, nInvoiceID, bInvoiceID, false);
		}

		/// <summary>
		/// Selects the VAT Trans
		/// </summary>
		/// <param name="connectBroker"></param>
		/// <param name="oleConnection"></param>
		/// <param name="oleTransaction"></param>
		/// <param name="bVatDraft"></param>
		/// <param name="nInvoiceID"></param>
		/// <param name="bInvoiceID"></param>
		/// <param name="bUnallocated">bool</param>
		/// <returns></returns>
		public static OleDbDataReader SelectVatTrans(string connectBroker, OleDbConnection oleConnection, OleDbTransaction oleTransaction, bool bVatDraft, int nInvoiceID, bool bInvoiceID, bool bUnallocated)
		{
			// Either selects VAT rows for one invoice, inside the caller's connection and
			// transaction when those are given, or selects them by ledger. bInvoiceID decides
			// which.
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.StoredProcedure;

			// The invoice ID is added as a string before the branch, so the ledger branch also
			// sends it as a parameter.
			command.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());

			#region Select Invoice
			if (bInvoiceID)
			{
				// Invoice lookup: drafts always use SelectVatDraftByInvoiceID. For transactions,
				// bUnallocated chooses SelectVatTransUC over SelectVatTransByInvoiceID.
				// bUnallocated has no effect when bVatDraft is true.
				if (bVatDraft)
					command.CommandText = Resource.SelectVatDraftByInvoiceID;
				else
					if( !bUnallocated )
					command.CommandText = Resource.SelectVatTransByInvoiceID;
				else
					command.CommandText = Resource.SelectVatTransUC;

				// Binds the caller's connection and transaction, so the read sees rows written
				// earlier in the same transaction. With the null defaults from the shorter
				// overloads, both are null.
				command.Connection = oleConnection;
				command.Transaction = oleTransaction;

				OleDbDataReader reader = null;;
				// With a caller connection, the command-only ExecuteOLEReader overload runs on it.
				// Otherwise a connection is opened from connectBroker.
				if (oleConnection != null)
					reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(command);
				else
					reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectBroker, command);

				if(reader!=null)
					if (reader.FieldCount <= 0)
					{
						if (reader != null && !reader.IsClosed)
						{
							reader.Close(); 
						}
						return null;  // we need to return the connection

					}
					else
					{
						return reader;
					}
				else
					return null;
			}
				#endregion
			#region Select Ledger
			else
			{
				// Ledger lookup: picks only between draft and transaction. bUnallocated is not
				// read here.
				if (bVatDraft)
					command.CommandText = Resource.SelectVatDraftByLedger;
				else
					command.CommandText = Resource.SelectVatTransByLedger;

				// The ledger branch always opens its own connection from connectBroker; any
				// oleConnection and oleTransaction passed in are not attached to this command.
				OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectBroker, command);

				if(reader!=null)
					if (reader.FieldCount <= 0)
					{
						if (reader != null && !reader.IsClosed)
						{
							reader.Close(); 
						}
						return null;  // we need to return the connection

					}
					else
					{
						return reader;
					}
				else
					return null;
			}
			#endregion
		}

		/// <summary>
		/// GetVatTrans
		/// </summary>
		/// <param name="connectBroker"></param>
		/// <param name="bVatDraft">bool</param>
		/// <param name="dtMinDate">DateTime</param>
		/// <param name="dtMaxDate">DateTime</param>
		/// <param name="bPeriod">bool</param>
		/// <param name="IncludeOutOfScope"></param>

		/// <returns></returns>
		public static OleDbDataReader SelectVatTrans(string connectBroker, bool bVatDraft, DateTime dtMinDate, DateTime dtMaxDate, bool bPeriod, bool IncludeOutOfScope)
		{
			// Selects VAT rows between two bounds. bPeriod decides whether the bounds are read as
			// accounting periods or as plain dates.
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.StoredProcedure;

			// Dates are sent as ToLongDateString text, not as DateTime values. The text follows
			// the current culture's long date pattern and has no time part, so the database must
			// parse that format.
			command.Parameters.Add(Resource.paramMinDate, dtMinDate.ToLongDateString());
			command.Parameters.Add(Resource.paramMaxDate, dtMaxDate.ToLongDateString());

			// Four-way choice. bPeriod picks the PeriodRange or DateRange procedure names, and
			// bVatDraft picks draft over transaction. IncludeOutOfScope only matters for non-draft
			// rows, where it picks the Including9 variant; drafts have no such variant.
			if (bPeriod == true)
				if (bVatDraft == true)
					command.CommandText = Resource.SelectVatDraftByPeriodRange;
				else
					if( IncludeOutOfScope )
					command.CommandText = Resource.SelectVatTransByPeriodRangeIncluding9;
				else
					command.CommandText = Resource.SelectVatTransByPeriodRange;
			else
				if (bVatDraft == true)
				command.CommandText = Resource.SelectVatDraftByDateRange;
			else
				if( IncludeOutOfScope )
					command.CommandText = Resource.SelectVatTransByDateRangeIncluding9;
				else
					command.CommandText = Resource.SelectVatTransByDateRange;	

			OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectBroker, command);

			if(reader!=null)
				if (reader.FieldCount <= 0)
				{
					if (reader != null && !reader.IsClosed)
					{
						reader.Close(); 
					}
					return null;  // we need to return the connection

				}
				else
				{
					return reader;
				}
			else
				return null;
		}

		/// <summary>
		/// GetVatTrans
		/// </summary>
		/// <param name="connectBroker"></param>
		/// <param name="bVatDraft">bool</param>
		/// <param name="dtPeriod">DateTime</param>
		/// <param name="IncludeOutOfScope"></param>
		/// <returns></returns>
		public static OleDbDataReader SelectVatTrans(string connectBroker, bool bVatDraft, DateTime dtPeriod, bool IncludeOutOfScope)
		{
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.StoredProcedure;

			// One period, again sent as culture-formatted long date text.
			command.Parameters.Add(Resource.paramPeriod, dtPeriod.ToLongDateString());

			// As in the range overload, IncludeOutOfScope is only read when bVatDraft is false.
			if (bVatDraft == true)
				command.CommandText = Resource.SelectVatDraftByPeriod;
			else
				if( IncludeOutOfScope )
					command.CommandText = Resource.SelectVatTransByPeriodIncluding9;
				else
					command.CommandText = Resource.SelectVatTransByPeriod;

			OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectBroker, command);

			if(reader!=null)
				if (reader.FieldCount <= 0)
				{
					if (reader != null && !reader.IsClosed)
					{
						reader.Close(); 
					}
					return null;  // we need to return the connection

				}
				else
				{
					return reader;
				}
			else
				return null;
		}
		#endregion

		#region Nominal Code
		public static OleDbDataReader SelectNominalList( string connectBroker )
		{
			// Reads the nominal code list with no parameters.
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.StoredProcedure;
			command.CommandText = Resource.SelectNominalList;

			OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectBroker, command);

			if(reader!=null)
				if (reader.FieldCount <= 0)
				{
					if (reader != null && !reader.IsClosed)
					{
						reader.Close(); 
					}
					return null;  // we need to return the connection

				}
				else
				{
					return reader;
				}
			else
				return null;
		}

		public static OleDbDataReader SelectLedgerItem( string connectBroker, int nLedgerID )
		{
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.StoredProcedure;
			// The ledger ID goes in as a string, while SelectLedger further down passes the same
			// parameter name as an int.
			command.Parameters.Add(Resource.paramLedgerID, nLedgerID.ToString());
			command.CommandText = Resource.SelectNominalLedgerByID;

			OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectBroker, command);

			if(reader!=null)
				if (reader.FieldCount <= 0)
				{
					if (reader != null && !reader.IsClosed)
					{
						reader.Close(); 
					}
					return null;  // we need to return the connection

				}
				else
				{
					return reader;
				}
			else
				return null;
		}


		#endregion
		
		#region Ledger Entries

		/// <summary>
		/// SelectLedger method used to get all ledger entries.
		/// </summary>
		/// <param name="connectBroker"></param>
		/// <param name="query">String</param>
		/// <returns>OleDbDataReader</returns>
		public static OleDbDataReader SelectLedger(string connectBroker, string query)
		{
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.StoredProcedure;

			// Maps a fixed keyword to a procedure. The match is exact and case-sensitive. Any
			// other value, including null, leaves CommandText at its default empty value before
			// execution.
			switch(query)
			{
				case "ALL":
					command.CommandText = Resource.SelectNominalLedger;
					break;
				case "ALLORDERED":
					command.CommandText = Resource.SelectNominalLedgerAllAndInactive;
					break;
				case "ACTIVEORDERED":
					command.CommandText = Resource.SelectNominalLedgerActiveOrdered;
					break;
				case "NOPERIODID":
					command.CommandText = Resource.SelectNominalLedgerNoPeriodID;
					break;

				case "JOURNALS":
					command.CommandText = Resource.SelectNominalLedgerJournals;
					break;
			}

			OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectBroker, command);

			if(reader!=null)
				if (reader.FieldCount <= 0)
				{
					if (reader != null && !reader.IsClosed)
					{
						reader.Close(); 
					}
					return null;  // we need to return the connection

				}
				else
				{
					return reader;
				}
			else
				return null;
		}


		/// <summary>
		/// SelectLedger method used to get a single ledger entry.
		/// </summary>
		/// <param name="connectBroker"></param>
		/// <param name="LedgerID">int</param>
		/// <param name="isByLedgerID">OverloadIdentifiers</param>
		/// <returns>OleDbDataReader</returns>
		public static OleDbDataReader SelectLedger(string connectBroker, int LedgerID, OverloadIdentifiers isByLedgerID)
		{
			// isByLedgerID is never read in this body. Its only effect is to make this signature
			// differ from SelectLedger(string, int), which looks up by transaction number.
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.StoredProcedure;

			command.Parameters.Add(Resource.paramLedgerID, LedgerID);
			command.CommandText = Resource.SelectNominalLedgerByLedgerID;

			OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectBroker, command);

			if(reader!=null)
				if (reader.FieldCount <= 0)
				{
					if (reader != null && !reader.IsClosed)
					{
						reader.Close(); 
					}
					return null;  // we need to return the connection

				}
				else
				{
					return reader;
				}
			else
				return null;
		}

		/// <summary>
		/// SelectLedger method used to get the ledger entries for a nominal code.
		/// </summary>
		/// <param name="connectBroker"></param>
		/// <param name="NominalID">int</param>
		/// <param name="bGroup">bool</param>
		/// <returns>OleDbDataReader</returns>
		public static OleDbDataReader SelectLedger(string connectBroker, int NominalID, bool bGroup)
		{
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.StoredProcedure;

			// bGroup only changes the procedure, to the Grouped variant; the nominal ID parameter
			// is the same in both cases.
			command.Parameters.Add(Resource.paramNominalID, NominalID);
			if (bGroup)
				command.CommandText = Resource.SelectNominalLedgerByNominalGrouped;
			else
				command.CommandText = Resource.SelectNominalLedgerByNominal;

			OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectBroker, command);

			if(reader!=null)
				if (reader.FieldCount <= 0)
				{
					if (reader != null && !reader.IsClosed)
					{
						reader.Close(); 
					}
					return null;  // we need to return the connection

				}
				else
				{
					return reader;
				}
			else
				return null;		
		}


		public static OleDbDataReader SelectLedger(string connectBroker, int NomID, string BatchRef)
		{
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.StoredProcedure;

			// Looks up ledger entries by nominal ID and batch reference together. A null BatchRef
			// is passed on as it is.
			command.Parameters.Add(Resource.paramNominalID, NomID);
			command.Parameters.Add(Resource.paramBatchRef, BatchRef);
			command.CommandText = Resource.SelectNominalLedgerByNominalIDBatchRef;

			OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectBroker, command);

			if(reader!=null)
				if (reader.FieldCount <= 0)
				{
					if (reader != null && !reader.IsClosed)
					{
						reader.Close(); 
					}
					return null;  // we need to return the connection

				}
				else
				{
					return reader;
				}
			else
				return null;		
		}

		/// <summary>
		/// SelectLedger method used to get the ledger entries for a transaction number.
		/// </summary>
		/// <param name="connectBroker"></param>
		/// <param name="nTransNo">int</param>
		/// <returns>OleDbDataReader</returns>
		public static OleDbDataReader SelectLedger(string connectBroker, int nTransNo)
		{
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.StoredProcedure;

			// Looks up every ledger line that shares one transaction number.
			command.Parameters.Add(Resource.paramTransNo, nTransNo);
			command.CommandText = Resource.SelectNominalLedgerByTransNo;

			OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectBroker, command);

			if(reader!=null)
				if (reader.FieldCount <= 0)
				{
					if (reader != null && !reader.IsClosed)
					{
						reader.Close(); 
					}
					return null;  // we need to return the connection

				}
				else
				{
					return reader;
				}
			else
				return null;		
		}

		/// <summary>
		/// SelectLedger method used to get the ledger entries for a nominal code within a date range.
		/// </summary>
		/// <param name="connectBroker"></param>
		/// <param name="NominalID">int</param>
		/// <param name="DateStart">DateTime</param>
		/// <param name="DateEnd">DateTime</param>
		/// <param name="bGroup">bool</param>
		/// <returns>OleDbDataReader</returns>
		public static OleDbDataReader SelectLedger(string connectBroker, int NominalID, DateTime DateStart, DateTime DateEnd, bool bGroup)
		{
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.StoredProcedure;

			command.Parameters.Add(Resource.paramNominalID, NominalID);
			// Unlike the VAT methods, these bounds go in as DateTime values, so no culture text
			// formatting is involved.
			command.Parameters.Add(Resource.paramNominalDateStart, DateStart);
			command.Parameters.Add(Resource.paramNominalDateEnd, DateEnd);
			if (bGroup)
				command.CommandText = Resource.SelectNominalLedgerByNominalDateGrouped;
			else
				command.CommandText = Resource.SelectNominalLedgerByNominalDate;
			OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectBroker, command);

			if(reader!=null)
				if (reader.FieldCount <= 0)
				{
					if (reader != null && !reader.IsClosed)
					{
						reader.Close(); 
					}
					return null;  // we need to return the connection

				}
				else
				{
					return reader;
				}
			else
				return null;		
		}
		/// <summary>
		/// SelectLedger method used to get an account by code.
		/// 
		/// </summary>
		/// <param name="connectBroker"></param>
		/// <param name="NominalID">int</param>
		/// <param name="PeriodStart">int</param>
		/// <param name="PeriodEnd">int</param>
		/// <param name="bGroup">bool</param>
		/// <returns>OleDbDataReader</returns>
		public static OleDbDataReader SelectLedger(string connectBroker, int NominalID, int PeriodStart, int PeriodEnd, bool bGroup)
		{
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.StoredProcedure;

			command.Parameters.Add(Resource.paramNominalID, NominalID);
			// Periods are integer numbers here, whereas SelectVatTrans receives periods as
			// DateTime.
			command.Parameters.Add(Resource.paramNominalPeriodStart, PeriodStart);
			command.Parameters.Add(Resource.paramNominalPeriodEnd, PeriodEnd);
			if (bGroup)
				command.CommandText = Resource.SelectNominalLedgerByNominalPeriodGrouped;
			else
				command.CommandText = Resource.SelectNominalLedgerByNominalPeriod;

			OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectBroker, command);

			if(reader!=null)
				if (reader.FieldCount <= 0)
				{
					if (reader != null && !reader.IsClosed)
					{
						reader.Close(); 
					}
					return null;  // we need to return the connection

				}
				else
				{
					return reader;
				}
			else
				return null;		
		}

		public static OleDbDataAdapter SelectVAT101Data(string connectBroker, bool Draft)
		{
			OleDbCommand command;
			// Each command gets its own new, unopened OleDbConnection built from the connection
			// string. OleDbDataAdapter.Fill opens a closed connection and closes it afterwards, so
			// the caller only has to fill.
			if (Draft == true)
				command = new OleDbCommand(Resource.SelectVat101ReportDraft, new OleDbConnection(connectBroker));
			else
				command = new OleDbCommand(Resource.SelectVat101Report, new OleDbConnection(connectBroker));

			command.CommandType = CommandType.StoredProcedure;

			// Returned unfilled; the report query runs only when the caller calls Fill.
			OleDbDataAdapter adapter = new OleDbDataAdapter(command);

			if(adapter!=null)
				return adapter;
			else
				return null;
		}

		public static OleDbDataAdapter SelectVAT101DataByDate(string connectBroker, bool Draft, DateTime DateStart, DateTime DateEnd, bool Dates)
		{
			OleDbCommand command;
			// Dates chooses between the ByDate and ByPeriod procedures, and Draft chooses the
			// Draft variant. The same two DateTime parameters are sent in all four cases.
			if (Dates == true)
				if (Draft == true)
					command = new OleDbCommand(Resource.SelectVat101ReportByDateDraft, new OleDbConnection(connectBroker));
				else
					command = new OleDbCommand(Resource.SelectVat101ReportByDate, new OleDbConnection(connectBroker));
			else
				if (Draft == true)
				command = new OleDbCommand(Resource.SelectVat101ReportByPeriodDraft, new OleDbConnection(connectBroker));
			else
				command = new OleDbCommand(Resource.SelectVat101ReportByPeriod, new OleDbConnection(connectBroker));


			command.Parameters.Add(Resource.paramMinDate, DateStart);
			command.Parameters.Add(Resource.paramMaxDate, DateEnd);
			command.CommandType = CommandType.StoredProcedure;

			OleDbDataAdapter adapter = new OleDbDataAdapter(command);

			if(adapter!=null)
				return adapter;
			else
				return null;
		}
		#endregion
		#endregion

		#region Ledger methods
		#region Save Methods
		/// <summary>
		/// SaveVATTrans
		/// </summary>
		/// <param name="connectBroker"></param>
		/// <param name="bVatDraft">bool</param>
		/// <param name="newTrans">bool</param>
		/// <param name="nInvoiceID">int</param>
		/// <param name="nInvoiceLine">int</param>
		/// <param name="sInvoiceRef">string</param>
		/// <param name="nVATCode">int</param>
		/// <param name="dInvVAT">double</param>
		/// <param name="dInvValue">double</param>
		/// <param name="dVATPaid">double</param>
		/// <param name="dNetPaid">double</param>
		/// <param name="nVATLedger">int</param>
		/// <param name="dtPeriod">DateTime</param>
		/// <param name="dtTransDate">DateTime</param>
		/// <param name="sReference">string</param>
		/// <param name="sBatchRef">string</param>
		/// <returns></returns>
		public static int SaveVATTrans(string connectBroker, bool bVatDraft, bool newTrans, int nInvoiceID, 
											int nInvoiceLine, string sInvoiceRef, int nVATCode,
											double dInvVAT, double dInvValue, double dVATPaid, 
											double dNetPaid, int nVATLedger, DateTime dtPeriod,
											DateTime dtTransDate, string sReference, string sBatchRef)
		{
			// Inserts a VAT transaction or draft row when newTrans is true, and updates one
			// otherwise. Returns 1 on success and 0 if any exception is thrown while building or
			// running the command.
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.StoredProcedure;

			// On insert, invoice ID and invoice line are added first. On update they are added
			// last, after the value parameters. Positional OleDb binding matches parameters to
			// procedure arguments by order, so each procedure must declare its arguments in that
			// order.
			if (newTrans)
			{
				if (bVatDraft == true)
					command.CommandText = Resource.InsertVatDraft;
				else
					command.CommandText = Resource.InsertVatTrans;

				command.Parameters.Add(Resource.paramInvoiceID, nInvoiceID);
				command.Parameters.Add(Resource.paramInvoiceLine, nInvoiceLine);
			}

			// The parameter adds and the execution sit inside the try, so the catch below covers
			// failures from both.
			try
			{
				//Query string not set so we can use param order for mySQL - nb. the OleDB transformer fixes it 
				//if we are using OleDb to SQL server.

				command.Parameters.Add(Resource.paramInvoiceRef, sInvoiceRef);
				// Numbers are sent as ToString text in the current culture. For example, 17.5
				// becomes "17.5", or "17,5" under a culture that uses a decimal comma, and the
				// database has to accept that form.
				command.Parameters.Add(Resource.paramVATCode, nVATCode.ToString());
				command.Parameters.Add(Resource.paramInvVat, dInvVAT.ToString());
				command.Parameters.Add(Resource.paramInvNet, dInvValue.ToString());
				command.Parameters.Add(Resource.paramVATPaid, dVATPaid.ToString());
				command.Parameters.Add(Resource.paramNetPaid, dNetPaid.ToString());
				command.Parameters.Add(Resource.paramVatLedger, nVATLedger.ToString());
				// Period and transaction date go in as long date text, so any time of day is
				// dropped.
				command.Parameters.Add(Resource.paramPeriod, dtPeriod.ToLongDateString());
				command.Parameters.Add(Resource.paramTransDate, dtTransDate.ToLongDateString());
				command.Parameters.Add(Resource.paramReference, sReference);
				command.Parameters.Add(Resource.paramBatchRef, sBatchRef);

				// The procedure name is set only now, for updates. No parameter depends on it, so
				// it can be set after the shared parameters have been added.
				if (!newTrans)
				{
					if (bVatDraft == true)
						command.CommandText = Resource.UpdateVatDraft;
					else
						command.CommandText = Resource.UpdateVatTrans;

					command.Parameters.Add(Resource.paramInvoiceID, nInvoiceID);
					command.Parameters.Add(Resource.paramInvoiceLine, nInvoiceLine);
				}

				// No rows are expected back. The reader exists only so it can be closed straight
				// away, which releases the connection that ExecuteOLEReader opened.
				OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectBroker, command);
			
				// close the reader just to be safe - in case we may get some locking from MS Jet.
				if (reader != null && !reader.IsClosed)
				{
					reader.Close(); 
				}
			}

			catch(Exception re)
			{
				// The exception message goes to the console and the caller only sees 0. Nothing is
				// rethrown.
				Console.WriteLine(re.Message);
				return 0;
			}
			// 1 means the command ran without throwing; it does not count the rows affected.
			return 1;
		}

		/// <summary>
		/// SaveVATTrans
		/// </summary>
		/// <param name="oleConnection"></param>
		/// <param name="oleTransaction"></param>
		/// <param name="bVatDraft">bool</param>
		/// <param name="newTrans">bool</param>
		/// <param name="nInvoiceID">int</param>
		/// <param name="nInvoiceLine">int</param>
		/// <param name="sInvoiceRef">string</param>
		/// <param name="nVATCode">int</param>
		/// <param name="dInvVAT">double</param>
		/// <param name="dInvValue">double</param>
		/// <param name="dVATPaid">double</param>
		/// <param name="dNetPaid">double</param>
		/// <param name="nVATLedger">int</param>
		/// <param name="dtPeriod">DateTime</param>
		/// <param name="dtTransDate">DateTime</param>
		/// <param name="sReference">string</param>
		/// <param name="sBatchRef">string</param>
		/// <returns></returns>
		public static int SaveVATTrans(OleDbConnection oleConnection, OleDbTransaction oleTransaction, bool bVatDraft, bool newTrans, int nInvoiceID, 
			int nInvoiceLine, string sInvoiceRef, int nVATCode,
			double dInvVAT, double dInvValue, double dVATPaid, 
			double dNetPaid, int nVATLedger, DateTime dtPeriod,
			DateTime dtTransDate, string sReference, string sBatchRef)
		{
			// Same insert or update as the overload above, but it runs on the caller's open
			// connection and transaction. Committing or rolling back is left to the caller.
			OleDbCommand command = new OleDbCommand();

			command.Connection = oleConnection;
			command.Transaction = oleTransaction;
			command.CommandType = CommandType.StoredProcedure;

			if (newTrans)
			{
				if (bVatDraft == true)
					command.CommandText = Resource.InsertVatDraft;
				else
					command.CommandText = Resource.InsertVatTrans;

				command.Parameters.Add(Resource.paramInvoiceID, nInvoiceID);
				command.Parameters.Add(Resource.paramInvoiceLine, nInvoiceLine);
			}

			try
			{
				//Query string not set so we can use param order for mySQL - nb. the OleDB transformer fixes it 
				//if we are using OleDb to SQL server.

				command.Parameters.Add(Resource.paramInvoiceRef, sInvoiceRef);
				command.Parameters.Add(Resource.paramVATCode, nVATCode.ToString());
				command.Parameters.Add(Resource.paramInvVat, dInvVAT.ToString());
				command.Parameters.Add(Resource.paramInvNet, dInvValue.ToString());
				command.Parameters.Add(Resource.paramVATPaid, dVATPaid.ToString());
				command.Parameters.Add(Resource.paramNetPaid, dNetPaid.ToString());
				command.Parameters.Add(Resource.paramVatLedger, nVATLedger.ToString());
				command.Parameters.Add(Resource.paramPeriod, dtPeriod.ToLongDateString());
				command.Parameters.Add(Resource.paramTransDate, dtTransDate.ToLongDateString());
				command.Parameters.Add(Resource.paramReference, sReference);
				command.Parameters.Add(Resource.paramBatchRef, sBatchRef);

				if (!newTrans)
				{
					if (bVatDraft == true)
						command.CommandText = Resource.UpdateVatDraft;
					else
						command.CommandText = Resource.UpdateVatTrans;

					command.Parameters.Add(Resource.paramInvoiceID, nInvoiceID);
					command.Parameters.Add(Resource.paramInvoiceLine, nInvoiceLine);
				}

				// The command-only overload uses command.Connection, so this write joins the
				// caller's transaction.
				OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(command);
			
				// close the reader just to be safe - in case we may get some locking from MS Jet.
				if (reader != null && !reader.IsClosed)
				{
					reader.Close(); 
				}
			}

			catch(Exception re)
			{
				Console.WriteLine(re.Message);
				return 0;
			}
			return 1;
		}


		public static int SaveNominalCode(string connectBroker,
											bool newRecord,
											int accountID,
											string analysisCode,
											string description,
											string groupCode,
											string subGroupCode,
											int internalCode,
											int nominalSet)
		{
			// Inserts or updates a nominal code. On a write that returns nothing, it returns the
			// new or existing ID; when the reader has columns it returns -1; when the reader has
			// no columns it returns 0.
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.StoredProcedure;
			// accountID goes in under Resource.paramInvoiceID. On update it is also added again
			// later as paramNominalID.
			command.Parameters.Add(Resource.paramInvoiceID, accountID.ToString());
			command.Parameters.Add(Resource.paramAnalysisCode1, analysisCode.ToString());
			command.Parameters.Add(Resource.paramDescription, description.ToString());
			// The in-use flag is always sent as ParseBool(true), which is "-1".
			command.Parameters.Add(Resource.paramInUse, ParseBool(true));
			command.Parameters.Add(Resource.paramGroup, groupCode.ToString());
			command.Parameters.Add(Resource.paramSubGroup, subGroupCode.ToString());
			command.Parameters.Add(Resource.paramInternalCode, internalCode.ToString());
			command.Parameters.Add(Resource.paramNominalSet, nominalSet.ToString());

			// Only new records get a creation stamp, built from long date text plus long time
			// text. The update branch instead appends the nominal ID as its last parameter.
			if (newRecord)
			{
				command.Parameters.Add(Resource.paramCreated, System.DateTime.Now.ToLongDateString()+" "+DateTime.Now.ToLongTimeString()); 
				command.CommandText = Resource.InsertNominalList;
			}
			else
			{
				command.Parameters.Add(Resource.paramNominalID, accountID.ToString());
				command.CommandText = Resource.UpdateNominalList;
			}
			
			// Unlike the VAT save methods, this call is not wrapped in a try, so exceptions reach
			// the caller.
			OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectBroker, command);
			
			// A reader with columns is taken to mean the procedure reported the code as in use,
			// and -1 is returned. A reader with no columns is closed and gives 0. Only a null
			// reader leads to the ID logic below.
			if(reader!=null)
				if (reader.FieldCount > 0)
				{
					return -1;// InUse
				}
				else
				{
					// close the reader just to be safe - in case we may get some locking from MS Jet.
					if (reader != null && !reader.IsClosed)
					{
						reader.Close(); 
					}
					return 0;
				}
			else
			{
				// if inserting then get back ID - it's all crap BUT - it gets around MS JET - man I hate this shit!
				if (accountID == 0)
				{
					// To get the new ID, the same command is rerun with its text swapped to
					// SelectMaxNominal. It still carries all the save parameters, and the highest
					// stored nominal ID is read back as the new one.
					command.CommandText = Resource.SelectMaxNominal;
					reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectBroker, command);
					int maxNominalID = 0;
					if (reader!=null)
						if (reader.Read())
						{
							// Parses the MaxNominal column of the first row. A DBNull value gives
							// "" here, which int.Parse rejects with a FormatException.
							maxNominalID = int.Parse(reader[Resource.MaxNominal].ToString()); 
							if (reader != null && !reader.IsClosed)
							{
								reader.Close(); 
							}
							return maxNominalID;
						}
						else
							return 0;

				}
				// Reached when accountID is not 0, and also when the max query returns null.
				// Either way the caller's ID is echoed back.
				return accountID;
			}

		}


		public static int SaveLedgerEntry(OleDbConnection oleConnection, OleDbTransaction oleTransaction, int nLedgerID, int nNominalID, DateTime dtTransDate, string sLedgerRef,
			string sBatchRef, double dBaseAmount, double dConvRate, string sCurrCode, int nTransNo, int nTransType, string sUserRef, double dAmount, int Period, Boolean TransAP, int nPeriodID, bool bUseDraftLedger, int nVatCodeID)
		{
			// Inserts a ledger line when nLedgerID is 0, and updates that line otherwise.
			// Everything runs on the caller's connection and transaction. Returns the line's ID,
			// or 0 if reading the new ID fails.
			OleDbCommand command = new OleDbCommand();
			command.Connection = oleConnection;
			command.Transaction = oleTransaction;
			command.CommandType = CommandType.StoredProcedure;

			// These fourteen parameters go in the same order for insert and update. The branch
			// below then adds the extra parameters at the end.
			command.Parameters.Add(Resource.paramNominalID, nNominalID);
			command.Parameters.Add(Resource.paramTransDate, dtTransDate.ToLongDateString());
			command.Parameters.Add(Resource.paramLedgerRef, sLedgerRef);
			command.Parameters.Add(Resource.paramBatchRef, sBatchRef);
			command.Parameters.Add(Resource.paramBaseAmount, dBaseAmount);
			command.Parameters.Add(Resource.paramConvRate, dConvRate);
			command.Parameters.Add(Resource.paramCurrCode, sCurrCode);
			command.Parameters.Add(Resource.paramTransNo, nTransNo);
			command.Parameters.Add(Resource.paramTransType, nTransType);
			command.Parameters.Add(Resource.paramUserRef, sUserRef);
			command.Parameters.Add(Resource.paramAmount, dAmount);
			command.Parameters.Add(Resource.paramPeriod, Period);
			command.Parameters.Add(Resource.paramTransAP, TransAP);
			command.Parameters.Add(Resource.paramPeriodID, nPeriodID);

			// Insert adds Created and then VatCodeID. bUseDraftLedger picks the draft ledger
			// procedure over the nominal ledger one.
			if (nLedgerID == 0)
			{
				command.Parameters.Add(Resource.paramCreated, System.DateTime.Now.ToLongDateString()+" "+DateTime.Now.ToLongTimeString()); 
				command.Parameters.Add(Resource.paramVatCodeID, nVatCodeID);

				if (!bUseDraftLedger)
					command.CommandText = Resource.InsertNominalLedger;
				else
					command.CommandText = Resource.InsertDraftLedger;

			}
			else
			{
				// Update adds VatCodeID and then the ledger ID as a string. It always uses
				// UpdateNominalLedger, whatever bUseDraftLedger is.
				command.Parameters.Add(Resource.paramVatCodeID, nVatCodeID);
				command.Parameters.Add(Resource.paramLedgerID, nLedgerID.ToString());
				
				command.CommandText = Resource.UpdateNominalLedger;
			}
			
			// The command-only overload keeps the write inside the caller's transaction.
			OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(command);

			if (nLedgerID == 0)
			{
				// The new ID is fetched by rerunning the same command, with all its parameters, as
				// SelectMaxLedger on the same transaction. Run inside the transaction, the read
				// includes the row just inserted.
				command.CommandText = Resource.SelectMaxLedger;
				reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(command);
				if (reader!=null)
					if (reader.Read())
				{
					// An empty MaxLedger value becomes ID 1. For example, "" gives 1, while "42"
					// parses to 42.
					if (reader[Resource.MaxLedger].ToString() != "")
						nLedgerID = int.Parse(reader[Resource.MaxLedger].ToString()); 
					else
						nLedgerID = 1;

					if (reader != null && !reader.IsClosed)
					{
						reader.Close(); 
					}

				}
				else
					return 0;
				else
					return 0;
			}
			// For updates this is the nLedgerID that was passed in. For inserts it is the value
			// read back from SelectMaxLedger.
			return nLedgerID;
		}


		public static int SaveLedgerEntry(string connectBroker, int nLedgerID, int nNominalID, DateTime dtTransDate, string sLedgerRef,
			string sBatchRef, double dBaseAmount, double dConvRate, string sCurrCode, int nTransNo, int nTransType, string sUserRef, double dAmount, int Period, Boolean TransAP, int nPeriodID, bool bUseDraftLedger, int nVatCodeID)
		{
			// Same as the overload above, but each of the two calls opens its own connection from
			// connectBroker, so the insert and the max-ID read are not in one transaction.
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.StoredProcedure;

			command.Parameters.Add(Resource.paramNominalID, nNominalID);
			command.Parameters.Add(Resource.paramTransDate, dtTransDate.ToLongDateString());
			command.Parameters.Add(Resource.paramLedgerRef, sLedgerRef);
			command.Parameters.Add(Resource.paramBatchRef, sBatchRef);
			command.Parameters.Add(Resource.paramBaseAmount, dBaseAmount);
			command.Parameters.Add(Resource.paramConvRate, dConvRate);
			command.Parameters.Add(Resource.paramCurrCode, sCurrCode);
			command.Parameters.Add(Resource.paramTransNo, nTransNo);
			command.Parameters.Add(Resource.paramTransType, nTransType);
			command.Parameters.Add(Resource.paramUserRef, sUserRef);
			command.Parameters.Add(Resource.paramAmount, dAmount);
			command.Parameters.Add(Resource.paramPeriod, Period);
			command.Parameters.Add(Resource.paramTransAP, TransAP);
			command.Parameters.Add(Resource.paramPeriodID, nPeriodID);

			if (nLedgerID == 0)
			{
				command.Parameters.Add(Resource.paramCreated, System.DateTime.Now.ToLongDateString()+" "+DateTime.Now.ToLongTimeString()); 
				command.Parameters.Add(Resource.paramVatCodeID, nVatCodeID);

				if (!bUseDraftLedger)
					command.CommandText = Resource.InsertNominalLedger;
				else
					command.CommandText = Resource.InsertDraftLedger;

			}
			else
			{
				command.Parameters.Add(Resource.paramVatCodeID, nVatCodeID);
				command.Parameters.Add(Resource.paramLedgerID, nLedgerID.ToString());
				
				command.CommandText = Resource.UpdateNominalLedger;
			}
			
			// The reader from the insert or update is not read. It is only replaced by the max-ID
			// reader when nLedgerID is 0.
			OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectBroker, command);

			if (nLedgerID == 0)
			{
				command.CommandText = Resource.SelectMaxLedger;
				reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectBroker, command);
				if (reader!=null)
					if (reader.Read())
					{
						if (reader[Resource.MaxLedger].ToString() != "")
							nLedgerID = int.Parse(reader[Resource.MaxLedger].ToString()); 
						else
							nLedgerID = 1;

						if (reader != null && !reader.IsClosed)
						{
							reader.Close(); 
						}

					}
					else
						return 0;
				else
					return 0;
			}
			return nLedgerID;
		}


		public static int SaveNote(OleDbConnection oleConnection, OleDbTransaction oleTransaction, int LedgerID, string narrTitle, string narrBody)
		{
			// Saves a titled narrative against a ledger ID on the caller's connection and
			// transaction, stamped with the current short date and short time. Always returns -1.
			OleDbCommand command = new OleDbCommand();
			command.Connection = oleConnection;
			command.Transaction = oleTransaction;
			command.CommandType = CommandType.StoredProcedure;
			command.Parameters.Add(Resource.paramLedgerID, LedgerID);
			command.Parameters.Add(cNarrative.paramTitle, narrTitle);
			// A null body is replaced with String.Empty before binding. The connection-string
			// overload below binds null as it is.
			if (narrBody == null)
				narrBody = String.Empty;
			command.Parameters.Add(cNarrative.paramNarrative, narrBody);
			command.Parameters.Add(cNarrative.paramDateStamp, DateTime.Now.ToShortDateString()+" "+DateTime.Now.ToShortTimeString()); 
	
			command.CommandText = Resource.SaveJournalNarrative;

			OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(command);

			// close the reader just to be safe - in case we may get some locking from MS Jet.
			if (reader != null && !reader.IsClosed)
			{
				reader.Close(); 
			}
			// -1 is returned whatever the procedure did, so the caller cannot read success from
			// it.
			return -1;
		}

		public static int SaveNote(string connectString, int LedgerID, string narrTitle, string narrBody)
		{
			// Same narrative save, but it opens its own connection from connectString. There is no
			// transaction, and narrBody is not checked for null.
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.StoredProcedure;
			command.Parameters.Add(Resource.paramLedgerID, LedgerID);
			command.Parameters.Add(cNarrative.paramTitle, narrTitle);
			command.Parameters.Add(cNarrative.paramNarrative, narrBody);
			command.Parameters.Add(cNarrative.paramDateStamp, DateTime.Now.ToShortDateString()+" "+DateTime.Now.ToShortTimeString()); 
	
			command.CommandText = Resource.SaveJournalNarrative;

			OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectString, command);

			// close the reader just to be safe - in case we may get some locking from MS Jet.
			if (reader != null && !reader.IsClosed)
			{
				reader.Close(); 
			}
			return -1;
		}

		#endregion

		#region Select Methods
		public static OleDbDataReader SelectNarratives(string connectString, int LedgerID)
		{
			OleDbCommand command = new OleDbCommand();
			command.CommandType = CommandType.StoredProcedure;
			command.CommandText = Resource.SelectJournalNarrative;
			// The parameter name here is Resource.LedgerID, not Resource.paramLedgerID, which the
			// narrative save methods use. The ID is sent as a string.
			command.Parameters.Add(Resource.LedgerID, LedgerID.ToString());

			OleDbDataReader reader = BRAROZO.Core.DataAccess.dataLayer.ExecuteOLEReader(connectString, command);

			if(reader!=null)
				if (reader.FieldCount <= 0)
				{
					if (reader != null && !reader.IsClosed)
					{
						reader.Close(); 
					}
					return null;  // we need to return the connection

				}
				else
				{
					return reader;
				}
			else
				return null;		
		}

		/// <summary>
		/// Selecs the Trial balance by date
		/// </summary>
		/// <param name="sdbConnect">db connection</param>
		/// <param name="sStartDate"></param>
		/// <param name="sEndDate"></param>
		/// <returns></returns>
		public static OleDbDataAdapter SelectTrialBalance(string sdbConnect, string sStartDate, string sEndDate)
		{
			// Start and end dates arrive as strings and are passed through unchanged. The caller
			// controls their format, and the parameter names are fixed literals, not Resource
			// entries.
			OleDbCommand cmd = new OleDbCommand(Resource.SelectTrialBalanceByDateRange, new OleDbConnection(sdbConnect));
			cmd.CommandType = CommandType.StoredProcedure;
			cmd.Parameters.Add("pdtStartDate", sStartDate);
			cmd.Parameters.Add("pdtEndDate", sEndDate);

			return new OleDbDataAdapter(cmd); 
		}

		/// <summary>
		/// Selects the trial balance by period
		/// </summary>
		/// <param name="sdbConnect"></param>
		/// <param name="nStartPeriod"></param>
		/// <param name="nEndPeriod"></param>
		/// <returns></returns>
		public static OleDbDataAdapter SelectTrialBalance(string sdbConnect, int nStartPeriod, int nEndPeriod)
		{
			OleDbCommand cmd;
			// Start and end both 0 selects the unfiltered SelectTrialBalance procedure with no
			// parameters. Any other pair, even 0 with 5, runs the period-range procedure with both
			// values.
			if( nStartPeriod == 0 && nEndPeriod == 0 )
			{
				cmd = new OleDbCommand(Resource.SelectTrialBalance, new OleDbConnection(sdbConnect));
				cmd.CommandType = CommandType.StoredProcedure;
			}
			else
			{
				cmd = new OleDbCommand(Resource.SelectTrialBalanceByPeriodRange, new OleDbConnection(sdbConnect));
				cmd.CommandType = CommandType.StoredProcedure;
				cmd.Parameters.Add("pnStartPeriod",nStartPeriod);
				cmd.Parameters.Add("pnEndPeriod",nEndPeriod);
			}
			return new OleDbDataAdapter(cmd); 
		}
		#endregion

		#endregion

		/// <summary>
		/// Turns a bool into the text "-1" or "0", the integer form of true and false sent for
		/// boolean columns. For example, ParseBool(true) gives "-1".
		/// </summary>
		private static string ParseBool(bool bValue)
		{
			if (bValue)
				return "-1"; // -1 TRUE
			else
				return "0";  // 0 FALSE
		}
	}
}
