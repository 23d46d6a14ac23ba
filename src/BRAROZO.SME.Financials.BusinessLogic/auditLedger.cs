/*
 * Writes audit records to the database through stored procedures and reads them back. auditLedger
 * gathers one ledger entry in its fields, and Save passes them in a fixed order to qryAuditLedger
 * using the connection string it holds. auditTrail holds one audit-trail row. Populate fills it
 * from the first row of qrySelectAuditTrail, and the two Save overloads send it to qryAuditTrail,
 * either on its own connection string or inside a caller's connection and transaction.
 * cAuditTrailList runs the same select and adds every row that parses to its bindable list as a
 * new auditTrail.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Windows.Forms;
using System.Xml.Serialization;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Stock;

namespace BRAROZO.SME.Financials.BusinessLogic
{
	/// <summary>
	/// Summary description for auditLedger.
	/// </summary>
	public class auditLedger
	{

		/// <summary>
		/// Passed to the data layer by Save, so it must be set through ConnectionString before Save
		/// is called.
		/// </summary>
		private string		connectString;
		
		private string		contactCode;
		private DateTime	transDate;
		private string		invNum;
		private string		invRef;
		private string		batchRef;
		private double		amount1;
		private double		amount2;
		private double		amount3;
		private int			vatCode;
		private string		nominalCode;
		private string		seqRef;
		private int			nominalTransNo;

		#region | Properties |
		public string ConnectionString
		{
			get {return this.connectString;}
			set {this.connectString = value;}
		}


		public string ContactCode	
		{
			get	{	return contactCode;	}
			set	{	contactCode = value; }
		}

		public DateTime TransactionDate	
		{
			get	{	return transDate;	}
			set	{	transDate = value; }
		}

		public string InvoiceNumber	
		{
			get	{	return invNum;	}
			set	{	invNum = value; }
		}

		public string InvoiceReference
		{
			get	{	return invRef;	}
			set	{	invRef = value; }
		}

		public string BatchReference	
		{
			get	{	return batchRef;	}
			set	{	batchRef = value; }
		}

		public double Amount1	
		{
			get	{	return amount1;	}
			set	{	amount1 = value; }
		}

		public double Amount2	
		{
			get	{	return amount2;	}
			set	{	amount2 = value; }
		}

		public double Amount3
		{
			get	{	return amount3;	
																	}
			set	{	amount3 = value; }
		}


		public string SeqRef	
		{
			get	{	return seqRef;	}
			set	{	seqRef = value; }
		}

		public int NominalTransNumber
		{
			get	{	return nominalTransNo;	}
			set	{	nominalTransNo = value; }
		}
		#endregion


		/// <summary>
		/// Builds a stored-procedure command and hands it, with connectString, to
		/// dataLayer.ExecuteOLEReader. Any reader that comes back is closed at once, since the call
		/// only writes. The OLE DB provider binds parameters by position, not by name, so the Add
		/// calls must stay in the order of the procedure's parameters.
		/// </summary>
		public void Save()
		{
	
			OleDbCommand		objCommand = new OleDbCommand();
			objCommand.CommandType = System.Data.CommandType.StoredProcedure;
		
			objCommand.Parameters.Add("psCode",				contactCode);
			objCommand.Parameters.Add("pdtDate",			transDate);
			objCommand.Parameters.Add("psInvoiceNumber",	invNum);
			objCommand.Parameters.Add("psInvoiceRef",		invRef);
			objCommand.Parameters.Add("psBatchRef",			batchRef);
			objCommand.Parameters.Add("pcurAmount1",		amount1);
			objCommand.Parameters.Add("pcurAmount2",		amount2);
			objCommand.Parameters.Add("pcurAmount3",		amount3);
			objCommand.Parameters.Add("psVATCode",			vatCode);
			objCommand.Parameters.Add("psNominalAccount",	nominalCode);
			objCommand.Parameters.Add("psSeqRef",			seqRef);
			objCommand.Parameters.Add("pnNomTransNo",		nominalTransNo);

			// Stored Procedure
			objCommand.CommandText = "qryAuditLedger";
			// There is no try block here, so an exception from the data layer passes straight to
			// the caller.
			OleDbDataReader objReader = dataLayer.ExecuteOLEReader(connectString,objCommand);
			if (objReader != null && !objReader.IsClosed) {objReader.Close();}
		}
	}

	#region | Clases |
	[TypedCollection(typeof(auditTrail))]
	public partial class auditTrail
	{
		/// <summary>
		/// Used only by the parameterless Save. Populate takes its connection string as an
		/// argument, and the transactional Save uses the caller's connection.
		/// </summary>
		private	string	connectString;
		
		private	string	batchRef;
		private	int		recordType;
		private	string	recordCode;
		private	DateTime transDate;
		private	string	nomCode;
		private	string	description;
		private	string	reference;		
		private	string	taxCode;
		private	double	netAmount;
		private	double	taxAmount;
		private	double	discAmount;			
		private double	casVAT;

		#region | Properties |
		public string ConnectionString
		{
			get {return this.connectString;}
			set {this.connectString = value;}
		}

		public string BatchRef
		{
			get {return this.batchRef;}
			set {this.batchRef = value;}
		}

		public int RecordType	
		{
			get	{	return recordType;	}
			set	{	recordType = value; }
		}

		public string RecordCode	
		{
			get	{	return recordCode;	}
			set	{	recordCode = value; }
		}

		public DateTime TransactionDate	
		{
			get	{	return transDate;	}
			set	{	transDate = value; }
		}

		public string NominalCode	
		{
			get	{	return nomCode;	}
			set	{	nomCode = value; }
		}

		public string Description
		{
			get {return this.description;}
			set {this.description = value;}
		}

		public string Reference
		{
			get {return this.reference;}
			set {this.reference = value;}
		}

		public string TaxCode
		{
			get {return this.taxCode;}
			set {this.taxCode = value;}
		}

		public double NetAmount
		{
			get {return this.netAmount;}
			set {this.netAmount = value;}
		}

		public double TaxAmount
		{
			get {	return taxAmount;			}
			set {	taxAmount = value; }
		}

		public double DiscountAmount	
		{
			get	{	return discAmount;	}
			set	{	discAmount = value; }
		}
					  
		public double CASVAT
		{
			get	{	return casVAT;	}
			set	{	casVAT = value; }
		}
		#endregion

		#region | Functions |
		// Population Methods
		public void Populate(string connectString)
		{
			// The procedure is called with no parameters and only its first row is read. An empty
			// result leaves every field as it was.
			OleDbCommand		objCommand = new OleDbCommand();
			objCommand.CommandType = System.Data.CommandType.StoredProcedure;
			objCommand.CommandText = "qrySelectAuditTrail";

			OleDbDataReader objReader = dataLayer.ExecuteOLEReader(connectString,objCommand);

			try
			{
				// Columns are parsed in this order. A null column turns into an empty string
				// through ToString, so a null NetAmount makes double.Parse throw. The fields set
				// before the failure keep their new values and the rest keep their old ones.
				if (objReader != null && objReader.Read())
				{
					this.batchRef = objReader["BatchRef"].ToString();
					this.recordType = int.Parse(objReader["Type"].ToString());
					this.recordCode = objReader["Code"].ToString();
					this.nomCode = objReader["NomCode"].ToString();
					this.description = objReader["Description"].ToString();
					this.transDate = DateTime.Parse(objReader["TransDate"].ToString());
					this.reference = objReader["Reference"].ToString();
					this.taxCode = objReader["TaxCode"].ToString();
					this.netAmount = double.Parse(objReader["NetAmount"].ToString ());
					this.taxAmount =  double.Parse(objReader["TaxAmount"].ToString ());
					this.discAmount = double.Parse(objReader["Discount"].ToString ());
					this.casVAT = double.Parse(objReader["CASVAT"].ToString ());
				}

				if (objReader != null && !objReader.IsClosed) {objReader.Close();}
		}
		catch(Exception ex)
		{
			if (objReader != null && !objReader.IsClosed) {objReader.Close();}
			Console.WriteLine(ex.Message);
		}
			
			if (objReader != null && !objReader.IsClosed) {objReader.Close();}
		}

		// Save & Get Methods
		public void Save()
		{
	
			OleDbCommand		objCommand = new OleDbCommand();
			objCommand.CommandType = System.Data.CommandType.StoredProcedure;
		
			// Same positional rule as auditLedger.Save: the order of these Add calls must match
			// the parameters of qryAuditTrail. The transactional overload below repeats the same
			// list, so change both together.
			objCommand.Parameters.Add("psBatchRef",batchRef);
			objCommand.Parameters.Add("pnType",this.recordType);
			objCommand.Parameters.Add("psCode",recordCode);			
			objCommand.Parameters.Add("psNomCode",nomCode);
			objCommand.Parameters.Add("psDescription",description);
			// The date is sent as a DateTime, not as text, so the procedure receives no
			// culture-dependent text. Only the date part is stored.
			objCommand.Parameters.Add("pdtTransDate",transDate.Date);
			objCommand.Parameters.Add("psReference",reference);
			objCommand.Parameters.Add("psTaxCode",taxCode);
			objCommand.Parameters.Add("pdNet",netAmount);
			objCommand.Parameters.Add("pdTax",taxAmount);
			objCommand.Parameters.Add("pdDisc",discAmount);
			objCommand.Parameters.Add("pdCASVAT",casVAT);

			// Stored Procedure
			objCommand.CommandText = "qryAuditTrail";
				
			OleDbDataReader objReader = dataLayer.ExecuteOLEReader(connectString,objCommand);
			if (objReader != null && !objReader.IsClosed) {objReader.Close();}
		}

		/// <summary>
		/// Binds the command to the caller's open connection and transaction, so the insert commits
		/// or rolls back with the caller's other work. This method commits nothing and closes
		/// nothing but the reader.
		/// </summary>
		public void Save(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{

			OleDbCommand		objCommand = new OleDbCommand();
			objCommand.Connection = oleConnection;
			objCommand.Transaction = oleTransaction;
			objCommand.CommandType = System.Data.CommandType.StoredProcedure;
		
			objCommand.Parameters.Add("psBatchRef",batchRef);
			objCommand.Parameters.Add("pnType",this.recordType);
			objCommand.Parameters.Add("psCode",recordCode);			
			objCommand.Parameters.Add("psNomCode",nomCode);
			objCommand.Parameters.Add("psDescription",description);
			objCommand.Parameters.Add("pdtTransDate",transDate.Date);
			objCommand.Parameters.Add("psReference",reference);
			objCommand.Parameters.Add("psTaxCode",taxCode);
			objCommand.Parameters.Add("pdNet",netAmount);
			objCommand.Parameters.Add("pdTax",taxAmount);
			objCommand.Parameters.Add("pdDisc",discAmount);
			objCommand.Parameters.Add("pdCASVAT",casVAT);

			// Stored Procedure
			objCommand.CommandText = "qryAuditTrail";
				
			// The command already carries its connection, so no connection string is passed here.
			OleDbDataReader objReader = dataLayer.ExecuteOLEReader(objCommand);
			if (objReader != null && !objReader.IsClosed) {objReader.Close();}
		}
		#endregion
	}


	// Bindable Collection Classes
	public class cAuditTrailList: cSMEBindingList
	{
		public cAuditTrailList():base(typeof(auditTrail))
		{
		}

		public void Populate(string connectBroker)
		{
			// The connection is created unopened. OleDbDataAdapter.Fill opens a closed connection
			// itself and closes it again when it is done.
			OleDbCommand objCommand = 	new OleDbCommand("qrySelectAuditTrail", 
										new System.Data.OleDb.OleDbConnection(connectBroker));

			objCommand.CommandType = System.Data.CommandType.StoredProcedure;
			OleDbDataAdapter  objAdapter = new OleDbDataAdapter(objCommand);
	
			if (objAdapter != null)
			{
				PopulateDetails(connectBroker, objAdapter);
			}
		}

		/// <summary>
		/// Clears the list before adding, so calling Populate again replaces the contents rather
		/// than appending to them.
		/// </summary>
		private void PopulateDetails(string connectBroker, OleDbDataAdapter  objAdapter)
		{

			string	s = "";
			auditTrail	o = new auditTrail(connectBroker);
			DataTable objDataTable = new DataTable();
			objAdapter.Fill(objDataTable);

			this.Clear();

			foreach (DataRow x in objDataTable.Rows)
			{
				try
				{

					// A fresh object for each row, so every list entry is a separate instance.
					o = new auditTrail(connectBroker);
					o.BatchRef = x["BatchRef"].ToString();
					o.RecordType = int.Parse(x["Type"].ToString());
					o.RecordCode = x["Code"].ToString();
					o.NominalCode = x["NomCode"].ToString();
					o.Description = x["Description"].ToString();
					o.TransactionDate = DateTime.Parse(x["TransDate"].ToString());
					o.Reference = x["Reference"].ToString();
					o.TaxCode = x["TaxCode"].ToString();

					// A null amount column reads as an empty string after ToString, so each amount
					// falls back to 0 instead of failing. For example, a row with NetAmount null
					// and TaxAmount 17.5 gives NetAmount 0 and TaxAmount 17.5. Type and TransDate
					// have no such fallback: a null there throws, and the row is dropped.
					s = x["NetAmount"].ToString();
					if (s == "") {o.NetAmount = 0;}else{o.NetAmount = double.Parse(s);}

                    s = x["TaxAmount"].ToString ();
					if (s == "") {o.TaxAmount = 0;}else{o.TaxAmount = double.Parse(s);}

					s = x["Discount"].ToString ();
					if (s == "") {o.DiscountAmount = 0;}else{o.DiscountAmount = double.Parse(s);}

					s = x["CASVAT"].ToString ();
					if (s == "") {o.CASVAT = 0;}else{o.CASVAT = double.Parse(s);}
				}
				catch (Exception ex)
				{
					Console.Write(ex.Message);
					// A bad row is left out. Rows before and after it are still loaded.
					continue;
				}
				if (o != null)
					this.Add(o);
			}
		}
	}
	#endregion
}
