/*
 * Creates a new bank record on a connection string, subscribed to queued exceptions.
 */
using System;

namespace BRAROZO.SME.Invoice
{
	public partial class cBankRec
	{
		public cBankRec(string connectBroker)
		{
			connectString = connectBroker;
			MessageQueue.NewException += new ExceptionEnqueued(this.MessageEnqueued);
			this.IsNew = true;
		}
	}
}
