using System;
using System.Data.OleDb;

namespace BRAROZO.SME.Codes
{
	/// <summary>
	/// Constructors of cNominalAccount; the rest of the class is in cNominalAccount.MembersAndList.cs.
	/// </summary>
	public partial class cNominalAccount
	{
		#region Constructors
		public cNominalAccount()
		{
			exQueue = new ExceptionQueue();
			exQueue.NewException += new ExceptionEnqueued(MessageEnqueued);
			analysisCode = ""; accountDescription = "";
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		public cNominalAccount(string connectBroker) : this()
		{
			connectString = connectBroker;
		}

		/// <summary>
		/// Constructor for an account read and saved inside the caller's transaction.
		/// </summary>
		public cNominalAccount(string connectBroker, OleDbConnection oleConnection, OleDbTransaction oleTransaction) : this(connectBroker)
		{
			this.oleConnection = oleConnection;
			this.oleTransaction = oleTransaction;
		}
		#endregion
	}
}
