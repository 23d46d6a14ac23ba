/*
 * Both constructors flag a new remittance; only the connection-string one subscribes to queued
 * exceptions.
 */
using System;

namespace BRAROZO.SME.Invoice
{
	public partial class cRemittance
	{
		public cRemittance()
		{
			this.IsNew = true;
		}

		public cRemittance(string connectBroker)
		{
			connectString = connectBroker;
			MessageQueue.NewException += new ExceptionEnqueued(this.MessageEnqueued);
			this.IsNew = true;
		}
	}
}
