/*
 * Records an audit entry for an invoice by passing its code, date, reference, type, subtype,
 * totals and nominal transaction number to the stored query qryAuditInvoice. Callers set
 * ConnectionBroker and the value properties, then call Save; nothing is read back.
 */
using System;
using BRAROZO.Core.DataAccess;
using System.Data.OleDb;

namespace BRAROZO.SME.Invoice
{
	public class auditInvoice
	{
		private string connectString;
		private string code;
		private DateTime transDate;
		private string reference;
		private int type;
		private int subType;
		private double invoiceTotal;
		private double vatTotal;
		private int nomTransNo;

		public string ConnectionBroker
		{
			get { return this.connectString; }
			set { this.connectString = value; }
		}

		public string Code
		{
			get { return this.code; }
			set { this.code = value; }
		}
		
		public DateTime TransDate
		{
			get { return this.transDate; }
			set { this.transDate = value; }
		}

		public string Reference
		{
			get { return this.reference; }
			set { this.reference = value; }
		}

		public int Type
		{
			get { return this.type; }
			set { this.type = value; }
		}

		public int SubType
		{
			get { return this.subType; }
			set { value = subType = value; }
		}

		public double InvoiceTotal
		{
			get { return this.invoiceTotal; }
			set { this.invoiceTotal = value; }
		}

		public double VatTotal
		{
			get { return this.vatTotal; }
			set { this.vatTotal = value; }
		}

		public int NomTransNo
		{
			get { return this.nomTransNo; }
			set { this.nomTransNo = value; }
		}

		public void Save()
		{	
			OleDbCommand objCommand = new OleDbCommand();
			objCommand.CommandType = System.Data.CommandType.StoredProcedure;

			// OLE DB parameters bind by position, not by name, so this order must match the
			// parameter order of qryAuditInvoice.
			objCommand.Parameters.Add("psCode", this.Code);
			// The date is sent as a long-date string formatted by the current culture, so its text
			// depends on the machine's regional settings.
			objCommand.Parameters.Add("pdtTransDate", this.transDate.ToLongDateString());
			objCommand.Parameters.Add("psReference", this.reference);
			objCommand.Parameters.Add("psType", this.type);
			objCommand.Parameters.Add("psSubType", this.subType);
			objCommand.Parameters.Add("pcurInvTotal", this.invoiceTotal);
			objCommand.Parameters.Add("pcurVatTotal", this.vatTotal);
			objCommand.Parameters.Add("pnNomTransNo", this.nomTransNo);

			objCommand.CommandText = "qryAuditInvoice";

			OleDbDataReader objReader = dataLayer.ExecuteOLEReader(
				connectString, 
				objCommand);

			// The reader is opened only to run the query and is closed at once without reading any
			// rows.
			if(objReader != null)
				if(!objReader.IsClosed)
					objReader.Close();
		}
	}
}
