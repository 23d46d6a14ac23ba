/*
 * Builds and immediately writes audit trail rows. The connection-string constructor only records
 * where to write, and the full overload chains to it, fills every field through SetValues, then
 * calls Save. The transaction overload fills the same fields but saves through the caller's
 * connection and transaction, so the row commits or rolls back with that work.
 */
using System;
using System.Data.OleDb;

namespace BRAROZO.SME.Financials.BusinessLogic
{
	public partial class auditTrail
	{
		public auditTrail(string connectBroker)
		{
			this.connectString = connectBroker;
		}

		/// <summary>
		/// Writes one audit trail row on its own connection.
		/// </summary>
		public auditTrail(string connectBroker, string pBatchRef, int pRecordType, string pRecordCode, DateTime pTransDate,
			string pNomCode, string pDescription, string pReference, string pTaxCode,
			double pNetAmount, double pTaxAmount, double pDiscAmount, double pCasVAT) : this(connectBroker)
		{
			// Fields are filled before Save because building the object is itself the write;
			// callers such as PostUnallocatedCashReceipt never use the instance afterwards.
			SetValues(pBatchRef, pRecordType, pRecordCode, pTransDate, pNomCode, pDescription, pReference, pTaxCode, pNetAmount, pTaxAmount, pDiscAmount, pCasVAT);
			this.Save();
		}

		/// <summary>
		/// Writes one audit trail row inside the caller's transaction.
		/// </summary>
		public auditTrail(OleDbConnection oleConnection, OleDbTransaction oleTransaction, string pBatchRef, int pRecordType, string pRecordCode, DateTime pTransDate,
			string pNomCode, string pDescription, string pReference, string pTaxCode,
			double pNetAmount, double pTaxAmount, double pDiscAmount, double pCasVAT)
		{
			// This overload does not chain to the connection-string constructor, so connectString
			// stays unset and Save relies only on the passed connection and transaction.
			SetValues(pBatchRef, pRecordType, pRecordCode, pTransDate, pNomCode, pDescription, pReference, pTaxCode, pNetAmount, pTaxAmount, pDiscAmount, pCasVAT);
			this.Save(oleConnection, oleTransaction);
		}

		/// <summary>
		/// Parameters are assigned to fields exactly as given, with no checks, so null strings and
		/// zero amounts reach Save unchanged.
		/// </summary>
		private void SetValues(string pBatchRef, int pRecordType, string pRecordCode, DateTime pTransDate,
			string pNomCode, string pDescription, string pReference, string pTaxCode,
			double pNetAmount, double pTaxAmount, double pDiscAmount, double pCasVAT)
		{
			this.batchRef = pBatchRef;
			this.recordType = pRecordType;
			this.recordCode = pRecordCode;
			this.transDate = pTransDate;
			this.nomCode = pNomCode;
			this.description = pDescription;
			this.reference = pReference;
			this.taxCode = pTaxCode;
			this.netAmount = pNetAmount;
			this.taxAmount = pTaxAmount;
			this.discAmount = pDiscAmount;
			this.casVAT = pCasVAT;
		}
	}
}
