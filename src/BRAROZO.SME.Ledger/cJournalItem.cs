using System;
using BRAROZO.SME.Codes;
using LocalResources = BRAROZO.SME.Ledger.Resource;

namespace BRAROZO.SME.Ledger
{
	/// <summary>
	/// A ledger item that also holds a VAT amount and a bank nominal id. Its exception queue is
	/// separate from the base class one used by the inherited Save and Refresh; its events are the
	/// base class ones, which the inherited Save raises.
	/// </summary>
	[TypedCollection(typeof(cJournalItem))]
	public class cJournalItem : cLedgerItem
	{
		#region Declarations
		private ExceptionQueue				exQueue					= new ExceptionQueue();


		private double				dBaseVATAmount				= 0;
		private int					nBankNomID					= 0;
		#endregion

		#region Events

		public event AfterSaveEventHandler AfterSave
		{
			add{base.AfterSave += value;}
			remove{base.AfterSave -= value;}
		}
		public event BeforeDeleteEventHandler BeforeDelete
		{
			add{base.BeforeDelete += value;}
			remove{base.BeforeDelete -= value;}
		}
		#endregion

		public cJournalItem(){
			IsNew	= true;
		}

		
		public cJournalItem(String connectBroker){
			ConnectionBroker = connectBroker;
			IsNew	= true;
		}

		public cJournalItem(String connectBroker, ExceptionEnqueued target){
			ConnectionBroker = connectBroker;
			exQueue.NewException += new ExceptionEnqueued(MessageEnqueued);
			exQueue.NewException += target;
			IsNew	= true;
		}

		public String Message{
			get{
				if(exQueue.Length>0)
					return exQueue[exQueue.Length-1].Message;
				else return "";
			}
		}

		public ExceptionQueue MessageQueue 
		{
			get {return exQueue;}
		}

		private void MessageEnqueued(Exception ex){
			Console.WriteLine(ex.Message);
		}

		public void AddMessage(Exception ex){
			exQueue.Add(ex);
		}

		/// <summary>
		/// This property returns the VAT calculated on the base amount supplied
		/// </summary>
		public virtual double DefaultVatAmount{
			get{
				if(VATCode!=null)
					return Math.Round((BaseAmount*ConversionRate) - (BaseAmount*ConversionRate)/((VATCode.Rate/100d)+1), 2);
				return 0;
			}
		}
		/// <summary>
		/// This properties holds the vat amount, so that the ledger item can be saved in one transaction with the journal itself.
		/// </summary>
		[TypedCollection(typeof(cJournalItem)), DisplayPropertyCollection(true)]
		public double BaseVATAmount{
			get {return dBaseVATAmount;}
			set {dBaseVATAmount = value;}
		}

		[TypedCollection(typeof(cJournalItem))]
		public int BankNomID{
			get {return nBankNomID;}
			set {nBankNomID = value;}
		}
	}
}
