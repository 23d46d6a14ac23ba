using System;
using System.ComponentModel.Design;

namespace Infragistics.Win.UltraWinDock.Design
{
	#region TransactionManager Class

	/// <summary>
	/// Utility class used to manage a <see cref="DesignerTransaction"/> object.
	/// </summary>
	internal class TransactionManager
	{
		#region Member Variables

		/// <summary>
		/// A null transaction means none is open; the type is reset to None whenever the
		/// transaction is cleared.
		/// </summary>
		private DesignerTransaction	transaction			= null;
		private TransactionType		transactionType		= TransactionType.None;
		private IServiceProvider	serviceProvider		= null;

		#endregion Member Variables

		#region Constructor

		/// <summary>
		/// Initializes a new instance of the <see cref="TransactionManager"/> class.
		/// </summary>
		/// <param name="provider">Service provider, usually the designer's component site.</param>
		internal TransactionManager(IServiceProvider provider)
		{
			// The provider is required because every host lookup goes through it.
			if (provider == null)
				throw new ArgumentNullException("provider", "Invalid provider specified");

			serviceProvider = provider;
		}

		#endregion Constructor

		#region Properties

		/// <summary>
		/// Returns true if a transaction is in progress.
		/// </summary>
		internal bool IsInTransaction
		{
			get { return null != transaction; }
		}

		/// <summary>
		/// Returns true if the host is already in a transaction
		/// </summary>
		internal bool IsHostInTransaction
		{
			// Without an IDesignerHost service this reports false rather than throwing.
			get 
			{
				IDesignerHost host = serviceProvider.GetService(typeof(IDesignerHost)) as IDesignerHost;

				if (host == null) 
					return false;

				return host.InTransaction;
			}
		}

		/// <summary>
		/// Returns the current transaction <see cref="TransactionType"/>.
		/// </summary>
		internal TransactionType TransactionType
		{
			get { return transactionType; }
		}

		#endregion Properties

		#region Methods

		/// <summary>
		/// Initiates a transaction.
		/// </summary>
		/// <param name="type">Transaction type (<see cref="TransactionType"/>) to perform.</param>
		/// <param name="name">Description of the transaction.</param>
		/// <returns>True if the transaction was successfully started.</returns>
		internal bool StartTransaction(TransactionType type, string name)
		{
			// already in transaction, so exit
			//
			if (IsInTransaction || IsHostInTransaction)
				return false;

			// get the designer host
			//
			IDesignerHost host = serviceProvider.GetService(typeof(IDesignerHost)) as IDesignerHost;

			// With no host no transaction can be created, so the state is left unchanged.
			if (host == null)
				return false;

			// Only one transaction is open at a time; nested starts are refused above and return
			// false.
			transaction = host.CreateTransaction(name);
			transactionType = type;

			return true;
		}

		/// <summary>
		/// Commits the current transaction.
		/// </summary>
		/// <param name="type">Transaction type (<see cref="TransactionType"/>) performed.</param>
		/// <returns>True if the transaction was successfully committed.</returns>
		internal bool CommitTransaction(TransactionType type)
		{
			// Commit and cancel must pass the same type used to start; a mismatch leaves the
			// transaction open.
			if (!IsInTransaction)
				return false;

			// differing transaction types, so exit
			//
			if (type != transactionType)
				return false;

			// Both fields are cleared after Commit, so if Commit throws the transaction stays
			// recorded as open.
			transaction.Commit();
			transactionType = TransactionType.None;
			transaction = null;

			return true;
		}
		
		/// <summary>
		/// Cancels the current transaction.
		/// </summary>
		/// <param name="type">Transaction type (<see cref="TransactionType"/>) performed.</param>
		/// <returns>True if the transaction was successfully canceled.</returns>
		internal bool CancelTransaction(TransactionType type)
		{
			if (!IsInTransaction)
				return false;

			// differing transaction types, so exit
			//
			if (type != transactionType)
				return false;

			// Same order as commit: the state is cleared only after Cancel returns.
			transaction.Cancel();
			transactionType = TransactionType.None;
			transaction = null;

			return true;
		}

		#endregion Methods
	}

	#endregion TransactionManager Class
}
