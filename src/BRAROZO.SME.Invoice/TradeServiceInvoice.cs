/*
 * Defines a sales invoice for traded goods and a bindable list of such invoices, both reading and
 * writing through QueryLibInvoice with a connection broker string. Save writes the invoice row,
 * then the sales header with its discount and delivery address, then each goods line, then the
 * first narrative note on a first save, and finally raises AfterSave. A second Save overload runs
 * the same steps inside a caller's OleDb connection and transaction and rethrows failures. Refresh
 * reloads one invoice with its contact, lines and notes, while the list's PopulateDetails builds
 * many invoices from one reader and then loads their lines and notes after closing it.
 * TotalInvoice rebuilds totals from the lines, and BeginEdit and CancelEdit keep a memberwise
 * snapshot in oldItem to restore values.
 */
using System;
using System.Collections;
using System.Data.OleDb;
using System.Windows.Forms;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Stock;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Period;
using BRAROZO.SME.Functions;
using BRAROZO.SME.Codes;

namespace BRAROZO.SME.Invoice
{
	[BRAROZO.SME.TypedCollection(typeof(cTradingInvoice))]
	public class cTradingInvoice : cSalesInvoice
	{
		private const int cSalesType = 1;

		/// <summary>
		/// Backing delegates for the AfterSave and BeforeDelete events; the explicit accessors
		/// below combine into and remove from these fields, and Save invokes AfterSaveEvent
		/// directly.
		/// </summary>
		private AfterSaveEventHandler AfterSaveEvent;
		private BeforeDeleteEventHandler BeforeDeleteEvent;
			
		/// <summary>
		/// Sales-header values kept beside the base invoice data; Save passes them to
		/// SaveSalesHeader and Refresh reads them back from the same row.
		/// </summary>
		private int invoiceNumber = 0;
		private string invoiceRef = "";
		private cPSDisc discCode = null;
		private int discDays = 0;
		private double discAmount = 0;
		private cAddress delAddress = null;
		private int ledgTransNo = 0;
		
		/// <summary>
		/// Created empty, so Lines is not null unless a caller assigns null.
		/// </summary>
		cGoodsLineList objLines = new cGoodsLineList();

		/// <summary>
		/// Snapshot taken by BeginEdit and read by CancelEdit; it is null outside an edit.
		/// </summary>
		cTradingInvoice oldItem = null;

		public cTradingInvoice()
		{
		}

		public cTradingInvoice(string connectBroker)
			: base(connectBroker)
		{
		}

		public cTradingInvoice(string connectBroker, ExceptionEnqueued target)
			: base(connectBroker, target)
		{
		}

		public override event AfterSaveEventHandler AfterSave
		{
			add
			{
				AfterSaveEvent = (AfterSaveEventHandler)System.Delegate.Combine(AfterSaveEvent, value);
			}

			remove
			{
				AfterSaveEvent = (AfterSaveEventHandler)System.Delegate.Remove(AfterSaveEvent, value);
			}
		}
		
		public override event BeforeDeleteEventHandler BeforeDelete
		{
			add
			{
				BeforeDeleteEvent = (BeforeDeleteEventHandler)System.Delegate.Combine(BeforeDeleteEvent, value);
			}

			remove
			{
				BeforeDeleteEvent = (BeforeDeleteEventHandler)System.Delegate.Remove(BeforeDeleteEvent, value);
			}
		}
		
		[DisplayPropertyCollection(true), TypedCollection(typeof(cServiceInvoice))]
		public int InvoiceNumber
		{
			get
			{
				return invoiceNumber;
			}
			set
			{
				invoiceNumber = value;
			}
		}

		[DisplayPropertyCollection(true), TypedCollection(typeof(cServiceInvoice))]
		public string InvoiceReference
		{
			get
			{
				return invoiceRef;
			}
			set
			{
				invoiceRef = value;
			}
		}

		[DisplayPropertyCollection(true), TypedCollection(typeof(cServiceInvoice))]
		public cPSDisc DiscountCode
		{
			// Reading the property creates an empty cPSDisc on the current ConnectionBroker when
			// none is set. Save reads the field instead, so an untouched discount is saved as an
			// empty code with zero days and amount.
			get
			{
				if (discCode == null)
				{
					discCode = new cPSDisc(ConnectionBroker);
				}
				return discCode;
			}
			set
			{
				discCode = value;
			}
		}

		[DisplayPropertyCollection(true), TypedCollection(typeof(cServiceInvoice))]
		public int DiscountDays
		{
			get
			{
				return discDays;
			}
			set
			{
				discDays = value;
			}
		}

		/// <summary>
		/// Holds the stored discount amount; Save does not read it and recomputes the amount from
		/// the discount percentage.
		/// </summary>
		[DisplayPropertyCollection(true), TypedCollection(typeof(cServiceInvoice))]
		public double BaseDiscountValue
		{
			get
			{
				return discAmount;
			}
			set
			{
				discAmount = value;
			}
		}
				
		[DisplayPropertyCollection(true), TypedCollection(typeof(cServiceInvoice))]
		public cAddress DeliveryAddress
		{
			// Lazily creates an empty cAddress, so Save can always read the address parts, while
			// delAddrID stays 0 when the field was never set.
			get
			{
				if (delAddress == null)
				{
					delAddress = new cAddress(ConnectionBroker);
				}
				return delAddress;
			}
			set
			{
				delAddress = value;
			}
		}

		[DisplayPropertyCollection(true), TypedCollection(typeof(cServiceInvoice))]
		public int LedgerTransactionNumber
		{
			get
			{
				return ledgTransNo;
			}
			set
			{
				ledgTransNo = value;
			}
		}


		public cGoodsLineList Lines
		{
			get
			{
				return objLines;
			}
			set
			{
				objLines = value;
			}
		}

#region Save/Refresh
		public override int Save()
		{
			cPeriod objPeriods = new cPeriod(ConnectionBroker);
			cGoodsLine objLine;
			int delAddrID = 0;
			bool IsNew = false;
			string discCode = "";
			int discDays = 0;
			double discAmt = 0;

			if (delAddress != null) delAddrID = delAddress.AddressID;
			if (this.discCode != null)
			{
				discCode = this.discCode.Code;
				discDays = this.discCode.Days;
				// The discount is a percentage of net, rounded to two places: net 123.45 at 2
				// percent gives 1.2345 × 2 = 2.469, saved as 2.47. Math.Round rounds exact
				// midpoints to the even digit.
				discAmt = System.Math.Round(((BaseInvoiceNet / 100) * this.discCode.Percentage), 2);
			}

			try
			{
				
				// An invoice with no InvoiceID yet counts as new; this.IsNew drives the header
				// write and the note, while the local IsNew below drives the lines.
				if (InvoiceID == 0) this.IsNew = true;
				else this.IsNew = false;
				IsNew = this.IsNew;

				CheckForNewer();

				LastChange = System.DateTime.Now;
				// Finds the accounting period for TransDate; its PeriodId is stored with the
				// invoice row.
				objPeriods.GetPeriod(TransDate);
				UserRef = invoiceRef;

				// With no transaction number, existing lines of subtypes 1 to 3 are deleted and
				// every line is then saved as new, even when the invoice already has an ID.
				if (this.TransactionNumber == 0)
				{
					if ((SubType == 1) || (SubType == 2) || (SubType == 3))
					{
						DeleteInvoiceLines();
					}
					IsNew = true;
				}

				// The returned ID replaces InvoiceID, and the header, lines and note written below
				// are keyed by it.
				InvoiceID = QueryLibInvoice.SaveInvoice(ConnectionBroker,
					InvoiceID,
					this.Contact.ContactID,
					TransDate,
					UserRef,
					InvoiceNumber.ToString(),
					Type,
					SubType,
					BasePaid,
					BaseInvoiceNet,
					BaseVatTotal,
					BaseInvoiceTotal,
					ConvRate,
					CurrCode.CurrencyCode,
					Status,
					0,
					TransactionNumber,
					Recurring,
					Ongoing,
					objPeriods.PeriodId,
					Matched,
					LastChange);

				// The address parts come through the DeliveryAddress getter, which supplies an
				// empty address when none was set.
				QueryLibInvoice.SaveSalesHeader(ConnectionBroker,
					this.IsNew, 
					InvoiceID,
					InvoiceNumber,
					InvoiceReference,
					SubType,
					discCode,
					discDays,
					discAmt,
					"S",
					delAddrID,
					DeliveryAddress.AddressContact,
					DeliveryAddress.Address1,
					DeliveryAddress.Address2,
					DeliveryAddress.Address3,
					DeliveryAddress.Town,
					DeliveryAddress.County,
					DeliveryAddress.Postcode,
					DeliveryAddress.Country,
					LedgerTransactionNumber);

				bool OKLine;
				for (int nCount = 0;	nCount < Lines.Count; nCount++)
				{
					objLine = (cGoodsLine)Lines[nCount];
					OKLine = true;
					// Only the final line is checked: with no stock ID and a blank description it
					// counts as an empty entry row and is not saved. Blank lines elsewhere are
					// saved.
					if (nCount == (Lines.Count - 1))
					{
						if ((objLine.Stock.StockID == 0) && (objLine.Stock.Description.Trim().Length == 0))
						{
							OKLine = false;
						}
					}
					if (OKLine)
					{
						objLine.InvoiceID = InvoiceID;
						// Line numbers follow list position, so a skipped final line leaves no
						// gap.
						objLine.InvoiceLine = nCount;
						objLine.IsNew = IsNew;
                        objLine.TransactionDate = this.TransDate;
						objLine.PostingLedger = VatLedger.cPurchase;
						objLine.Save();
					}
				}

				cNote objNote;
				// A note is written only on a first save, and only from the first Narrative entry.
				if (this.IsNew)
				{
					objNote = new cNote();
					if (Narrative.Count > 0)
					{
						objNote = (cNote)Narrative[0];
						QueryLibInvoice.SaveNote(ConnectionBroker, InvoiceID, objNote.Title, objNote.Narrative, QueryLibInvoice.NarrativeType.NarrativeInvoice);
					}
				}
			
			}
			catch (Exception ex)
			{
				// Errors are stamped with the time, recorded through AddMessage and printed, then
				// not rethrown: AfterSave still fires and the current InvoiceID is returned, which
				// stays 0 for a new invoice that failed before SaveInvoice.
				ex.Source = DateTime.Now.ToShortDateString() + " " + 
					DateTime.Now.ToShortTimeString() + 
					" : BRAROZO.SME.Invoice.cServiceInvoice.Save()";
				AddMessage(ex);
				Console.WriteLine(ex.Message);
			}
			if (AfterSaveEvent != null)
			{	
				AfterSaveEvent(this);
			}
			return InvoiceID;
		}
	
		public int Save(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			// The period lookup also runs inside the caller's connection and transaction.
			cPeriod objPeriods = new cPeriod(ConnectionBroker, oleConnection, oleTransaction);
			cGoodsLine objLine;
			int delAddrID = 0;
			bool IsNew = false;
			string discCode = "";
			int discDays = 0;
			double discAmt = 0;

			if (delAddress != null) delAddrID = delAddress.AddressID;
			if (this.discCode != null)
			{
				discCode = this.discCode.Code;
				discDays = this.discCode.Days;
				discAmt = System.Math.Round(((BaseInvoiceNet / 100) * this.discCode.Percentage), 2);
			}

			try
			{
				
				if (InvoiceID == 0) this.IsNew = true;
				else this.IsNew = false;
				IsNew = this.IsNew;

				CheckForNewer();

				LastChange = System.DateTime.Now;
				objPeriods.GetPeriod(TransDate);
				UserRef = invoiceRef;

				if (this.TransactionNumber == 0)
				{
					if ((SubType == 1) || 
						(SubType == 2) || 
						(SubType == 3)
						)
					{
						DeleteInvoiceLines();
					}
					IsNew = true;
				}

				InvoiceID = QueryLibInvoice.SaveInvoice(oleConnection,
					oleTransaction,
					InvoiceID,
					this.Contact.ContactID,
					TransDate,
					UserRef,
					InvoiceNumber.ToString(),
					Type,
					SubType,
					BasePaid,
					BaseInvoiceNet,
					BaseVatTotal,
					BaseInvoiceTotal,
					ConvRate,
					CurrCode.CurrencyCode,
					Status,
					0,
					TransactionNumber,
					Recurring,
					Ongoing,
					objPeriods.PeriodId,
					Matched,
					LastChange);

				QueryLibInvoice.SaveSalesHeader(oleConnection, oleTransaction,
					this.IsNew, 
					InvoiceID,
					InvoiceNumber,
					InvoiceReference,
					SubType,
					discCode,
					discDays,
					discAmt,
					"S",
					delAddrID,
					DeliveryAddress.AddressContact,
					DeliveryAddress.Address1,
					DeliveryAddress.Address2,
					DeliveryAddress.Address3,
					DeliveryAddress.Town,
					DeliveryAddress.County,
					DeliveryAddress.Postcode,
					DeliveryAddress.Country,
					LedgerTransactionNumber);

				bool OKLine;
				for (int nCount = 0; nCount < Lines.Count; nCount++)
				{
					objLine = (cGoodsLine)Lines[nCount];
					OKLine = true;
					if (nCount == (Lines.Count - 1))
					{
						if ((objLine.Stock.StockID == 0) && (objLine.Stock.Description.Trim().Length == 0))
						{
							OKLine = false;
						}
					}
					if (OKLine)
					{
						// Lines saved through this overload are linked back to this invoice when
						// they have no owner yet.
						if (objLine.Invoice == null) 
							objLine.Invoice = this;
						objLine.InvoiceID = InvoiceID;
						objLine.InvoiceLine = nCount;
						objLine.IsNew = IsNew;
						objLine.TransactionDate = this.TransDate;
						objLine.PostingLedger = VatLedger.cPurchase;
						objLine.Save(oleConnection, oleTransaction);
					}
				}

				cNote objNote;
				if (this.IsNew)
				{
					objNote = new cNote();
					if (Narrative.Count > 0)
					{
						objNote = (cNote)Narrative[0];
						QueryLibInvoice.SaveNote(oleConnection, oleTransaction, InvoiceID, objNote.Title, objNote.Narrative, QueryLibInvoice.NarrativeType.NarrativeInvoice);
					}
				}
			
			}
			catch (Exception ex)
			{
				ex.Source = DateTime.Now.ToShortDateString() + " " + 
					DateTime.Now.ToShortTimeString() + 
					" : BRAROZO.SME.Invoice.cServiceInvoice.Save()";
				AddMessage(ex);
				Console.WriteLine(ex.Message);
				// Unlike Save(), the exception propagates after logging, so AfterSave is not
				// raised and the caller holding the transaction sees the failure.
				throw(ex);
			}
			if (AfterSaveEvent != null)
			{	
				AfterSaveEvent(this);
			}
			return InvoiceID;
		}

		
		public override int Refresh()
		{
			try
			{
				// Reads one row by the current InvoiceID, so InvoiceID must be set before calling.
				OleDbDataReader objReader = QueryLibInvoice.SelectTradeServiceInvoice(ConnectionBroker, InvoiceID);
				if (objReader != null)
				{
					if (objReader.Read()) 
					{
						Ongoing = System.Boolean.Parse(objReader[Resource.Ongoing].ToString());
						Recurring = Boolean.Parse(objReader[Resource.Recurring].ToString());
						InvoiceID = Int32.Parse(objReader[Resource.InvoiceID].ToString());
						this.ConvRate = Double.Parse(objReader[Resource.ConvRate].ToString());
						this.BasePaid = Double.Parse(objReader[Resource.BasePaid].ToString());
						this.BaseInvoiceNet = Double.Parse(objReader[Resource.BaseTotalNet].ToString());
						this.BaseInvoiceTotal = Double.Parse(objReader[Resource.BaseTotalGross].ToString());
						this.BaseVatTotal = Double.Parse(objReader[Resource.BaseTotalVAT].ToString());
						this.TransDate = DateTime.Parse(objReader[Resource.TransDate].ToString());
						this.Status = Int32.Parse(objReader[Resource.Status].ToString());
						this.CurrCode.CurrencyCode = objReader[Resource.CurrCode].ToString();
						this.Contact.ContactID = Int32.Parse(objReader[Resource.ContactID].ToString());
						Reference = objReader[Resource.InvoiceReference].ToString();
						this.Type = Int32.Parse(objReader[Resource.Type].ToString());
						this.SubType = Int32.Parse(objReader[Resource.SubType].ToString());
						// The transaction number comes from the purchase column when nonzero,
						// otherwise from the sales column.
						if (int.Parse(objReader[Resource.PurchTrans].ToString()) != 0)
							TransactionNumber = Int32.Parse(objReader[Resource.PurchTrans].ToString());
						else
							TransactionNumber = Int32.Parse(objReader[Resource.SalesTrans].ToString());
						UserRef = objReader[Resource.UserRef].ToString();
						PeriodID = Int32.Parse(objReader[Resource.PeriodID].ToString());
						Matched = Boolean.Parse(objReader[Resource.Matched].ToString());
						// LastChange keeps its current value when the column is null.
						if (objReader[Resource.LastChange] != DBNull.Value)
							LastChange = DateTime.Parse(objReader[Resource.LastChange].ToString());

						this.invoiceNumber = Int32.Parse(objReader[Resource.InvoiceNumber].ToString());
						this.invoiceRef = objReader[Resource.InvoiceReference].ToString();
						// A discount code is applied only when non-empty; setting it goes through
						// the getter, which creates the cPSDisc first.
						if (objReader[Resource.DiscountCode].ToString() != "") DiscountCode.Code = objReader[Resource.DiscountCode].ToString();
						this.discDays = Int32.Parse(objReader[Resource.DiscountDays].ToString());
						this.discAmount = Double.Parse(objReader[Resource.DiscountAmount].ToString());

						this.DeliveryAddress.AddressContact = objReader[Resource.DelAddressName].ToString();
						this.DeliveryAddress.Address1 = objReader[Resource.DelAddress1].ToString();
						this.DeliveryAddress.Address2 = objReader[Resource.DelAddress2].ToString();
						this.DeliveryAddress.Address3 = objReader[Resource.DelAddress3].ToString();
						this.DeliveryAddress.Town = objReader[Resource.DelAddressTown].ToString();
						this.DeliveryAddress.County = objReader[Resource.DelAddressCounty].ToString();
						this.DeliveryAddress.Postcode = objReader[Resource.DelAddressPostCode].ToString();
						this.DeliveryAddress.Country = objReader[Resource.DelAddressCountry].ToString();
						this.DeliveryAddress.AddressID =  Convert.ToInt32(objReader[Resource.DeliveryAddressID]);

						this.ledgTransNo = Int32.Parse(objReader[Resource.LedgerTransNum].ToString());
					}
				
					// The reader is closed before Contact.Refresh and Lines.Populate run their own
					// queries; both run whenever a reader was returned, even if it had no row.
					if ((objReader != null) && (!objReader.IsClosed)) objReader.Close(); 
					Contact.Refresh();
					objLines.Populate(ConnectionBroker, InvoiceID);
				}

				// Each narrative row is added to the existing Narrative list.
				OleDbDataReader objReader1 = QueryLibInvoice.SelectNarratives(ConnectionBroker, InvoiceID);
				if (objReader1 != null)
				{
					cNote note;
					while (objReader1.Read())
					{
						note = new cNote();
						note.Narrative = objReader1["Body"].ToString();
						note.Title = objReader1["Title"].ToString();
						this.Narrative.Add(note);
					}
				}

				if ((objReader1 != null) && (!objReader1.IsClosed)) 
					objReader1.Close(); 
			}
			catch (Exception ex)
			{
				// Any parse or query error is recorded through AddMessage and InvoiceID is still
				// returned, so fields read before the failure keep their new values.
				ex.Source = DateTime.Now.ToShortDateString() + " " + 
					DateTime.Now.ToShortTimeString() + 
					" : BRAROZO.SME.Invoice.cServiceInvoice.Refresh()";
				AddMessage(ex);  
			}

			return InvoiceID;
		}

		public override int Delete()
		{
			return base.Delete();
		}


#endregion   
	
		#region Calculation
		/// <summary>
		/// Recomputes all three totals from the lines: each line's BaseVat is first reset to its
		/// DefaultVatAmount, then net and VAT are summed. Lines of net 100 with VAT 20 and net 50
		/// with VAT 10 give net 150, VAT 30 and total 180.
		/// </summary>
		public override void TotalInvoice()
		{
			double discPercent = 0;
			BaseInvoiceNet = 0;
			BaseVatTotal = 0;
			BaseInvoiceTotal = 0;

			if (DiscountCode != null) discPercent = DiscountCode.Percentage/100;
			
			for (int nCount = 0;	nCount < Lines.Count; nCount++)
			{
				((cGoodsLine)Lines[nCount]).BaseVat =
					((cGoodsLine)Lines[nCount]).DefaultVatAmount;

				BaseInvoiceNet += ((cGoodsLine)Lines[nCount]).BaseNet;
				BaseVatTotal += ((cGoodsLine)Lines[nCount]).BaseVat;
			}

			BaseInvoiceTotal = BaseInvoiceNet + BaseVatTotal;	
		}
		#endregion

		#region Cancel/Begin Edit
		/// <summary>
		/// Does nothing unless BeginEdit started an edit. Because the snapshot is a memberwise
		/// copy, reference members such as Lines, Contact and DeliveryAddress point to the same
		/// objects, so this restores which object is referenced but not changes made inside it.
		/// </summary>
		public override void CancelEdit()
		{
			if (IsEditing)
			{
				this.Contact = oldItem.Contact;
				this.ConvRate = oldItem.ConvRate;
				this.CurrCode = oldItem.CurrCode;
				this.Lines = oldItem.Lines;
				this.Ongoing = oldItem.Ongoing;
				this.BaseInvoiceNet = oldItem.BaseInvoiceNet;
				this.BaseInvoiceTotal = oldItem.BaseInvoiceTotal;
				this.BaseVatTotal = oldItem.BaseVatTotal;
				this.Recurring = oldItem.Recurring;
				this.Reference = oldItem.Reference;
				this.Status = oldItem.Status;
				this.SubType = oldItem.SubType;
				this.TransactionNumber = oldItem.TransactionNumber;
				this.TransDate = oldItem.TransDate;
				this.Type = oldItem.Type;
				this.UserRef = oldItem.UserRef;
				this.InvoiceNumber = oldItem.InvoiceNumber;
				this.InvoiceReference = oldItem.InvoiceReference;
				this.LedgerTransactionNumber = oldItem.LedgerTransactionNumber;
				this.BaseDiscountValue = oldItem.BaseDiscountValue;
				this.DiscountCode = oldItem.DiscountCode;
				this.BaseDiscountValue  = oldItem.BaseDiscountValue;
				this.DeliveryAddress = oldItem.DeliveryAddress;
				// Clearing the flag and the snapshot lets the next BeginEdit take a fresh copy.
				this.IsEditing = false;
				oldItem = null;
			}
		}

		/// <summary>
		/// A second BeginEdit during an edit keeps the first snapshot. HasChanged is set here, so
		/// the list's Update saves this invoice even if no value changes.
		/// </summary>
		public override void BeginEdit()
		{
			if (!IsEditing)
			{
				// The snapshot is a shallow copy of this object.
				oldItem = (cTradingInvoice)this.MemberwiseClone();
				this.IsEditing = true;
				this.HasChanged = true;
			}
		}
		#endregion


	}

	/// <summary>
	/// Binding list of trading invoices; its ConnectionBroker supplies a connection to items that
	/// lack one when Update saves them.
	/// </summary>
	public class cTradingInvoiceList : 
		cSMEBindingList
	{
		private string connectString = "";
		cTradingInvoice currentInstance = null;
		
		public cTradingInvoiceList() : base(typeof(cTradingInvoice))
		{
		}


		/// <summary>
		/// Loads every row that SelectSalesTrans returns for this broker.
		/// </summary>
		public void Populate(string connectBroker)
		{
			OleDbDataReader objReader = QueryLibInvoice.SelectSalesTrans(connectBroker);
			if (objReader != null) PopulateDetails(connectBroker, objReader);
			if ((objReader != null) && (!objReader.IsClosed)) objReader.Close(); 
		}

		/// <summary>
		/// Same as above, but passes nCustomerID to the query.
		/// </summary>
		public void Populate(string connectBroker, int nCustomerID)
		{
			OleDbDataReader objReader = QueryLibInvoice.SelectSalesTrans(connectBroker, nCustomerID);
			if (objReader != null) PopulateDetails(connectBroker, objReader);
			if ((objReader != null) && (!objReader.IsClosed)) objReader.Close(); 
		}
	
		/// <summary>
		/// Rows become cTradingInvoice objects; they are kept in a second list so their notes can
		/// be loaded after the main reader is closed.
		/// </summary>
		private void PopulateDetails(string connectBroker, OleDbDataReader objReader)
		{
			// Holds only the invoices created by this call, so notes are loaded for them alone.
			ArrayList end = new ArrayList();
		
			cTradingInvoice objInvoice;
			
			if (objReader != null)
			{
				while (objReader.Read()) 
				{
					objInvoice = new cTradingInvoice(connectBroker);
					objInvoice.Ongoing = System.Boolean.Parse(objReader[Resource.Ongoing].ToString());
					objInvoice.Recurring = Boolean.Parse(objReader[Resource.Recurring].ToString());
					objInvoice.InvoiceID = Int32.Parse(objReader[Resource.InvoiceID].ToString());
					objInvoice.BasePaid = Double.Parse(objReader[Resource.BasePaid].ToString());
					objInvoice.BaseInvoiceNet = Double.Parse(objReader[Resource.BaseNet].ToString());
					objInvoice.BaseVatTotal = Double.Parse(objReader[Resource.BaseVat].ToString());
					objInvoice.BaseInvoiceTotal = Double.Parse(objReader[Resource.BaseGross].ToString());
					objInvoice.ConvRate = Double.Parse(objReader[Resource.ConvRate].ToString());
					objInvoice.TransDate = DateTime.Parse(objReader[Resource.TransDate].ToString());
					objInvoice.Status = Int32.Parse(objReader[Resource.Status].ToString());
					objInvoice.CurrCode.CurrencyCode = objReader[Resource.CurrCode].ToString();
					objInvoice.Contact.ContactID = Int32.Parse(objReader[Resource.ContactID].ToString());
					// The transaction number is read from the PurchTrans column only here, unlike
					// Refresh.
					objInvoice.TransactionNumber = Int32.Parse(objReader[Resource.PurchTrans].ToString());
					objInvoice.Reference = objReader[Resource.Reference].ToString();
					objInvoice.UserRef = objReader[Resource.UserRef].ToString();
					if (objReader[Resource.LastChange] != DBNull.Value)
						objInvoice.LastChange = DateTime.Parse(objReader[Resource.LastChange].ToString());
					
					// DiscountCode.Code is assigned even when empty, which creates a cPSDisc
					// through the getter; Save then takes code, days and percentage from that
					// object.
					objInvoice.InvoiceNumber = Int32.Parse(objReader[Resource.InvoiceNumber].ToString());
					objInvoice.InvoiceReference = objReader[Resource.InvoiceReference].ToString();
					objInvoice.LedgerTransactionNumber = Int32.Parse(objReader[Resource.LedgerTransNum].ToString());
					objInvoice.BaseDiscountValue = Double.Parse(objReader[Resource.DiscountAmount].ToString());
					objInvoice.DiscountCode.Code = objReader[Resource.DiscountCode].ToString();

					// The delivery address ID column is not read here, unlike Refresh.
					objInvoice.DeliveryAddress.AddressContact = objReader[Resource.DelAddressName].ToString();
					objInvoice.DeliveryAddress.Address1 = objReader[Resource.DelAddress1].ToString();
					objInvoice.DeliveryAddress.Address2 = objReader[Resource.DelAddress2].ToString();
					objInvoice.DeliveryAddress.Address3 = objReader[Resource.DelAddress3].ToString();
					objInvoice.DeliveryAddress.Town = objReader[Resource.DelAddressTown].ToString();
					objInvoice.DeliveryAddress.County = objReader[Resource.DelAddressCounty].ToString();
					objInvoice.DeliveryAddress.Postcode = objReader[Resource.DelAddressPostCode].ToString();
					objInvoice.DeliveryAddress.Country = objReader[Resource.DelAddressCountry].ToString();

					this.Add(objInvoice);
					end.Add(objInvoice);
				}

			}
			// The main reader is closed before lines and notes are loaded, since those need
			// further queries.
			if ((objReader != null) && (!objReader.IsClosed)) objReader.Close(); 
			
			// This loop covers the whole list, so invoices already in it before this call also
			// reload their lines.
			foreach(cTradingInvoice invoice in this)
			{
				// Lines are loaded with the connectBroker argument.
				invoice.Lines.Populate(connectBroker, invoice.InvoiceID);
			}
			OleDbDataReader objReader1;
			cNote objNote;

			foreach (cTradingInvoice invoice in end)
			{

				objReader1 = QueryLibInvoice.SelectNarratives(connectBroker, invoice.InvoiceID);
				if (objReader1 != null)
				{

					while (objReader1.Read())
					{
						objNote = new cNote();
						objNote.Narrative = objReader1["Body"].ToString();
						objNote.Title = objReader1["Title"].ToString();
						invoice.Narrative.Add(objNote);
					}
				}

				if ((objReader1 != null) && (!objReader1.IsClosed)) objReader1.Close(); 
			}
		}

		/// <summary>
		/// Saves each invoice with HasChanged set through the parameterless Save, so a failure is
		/// recorded on that invoice and does not stop the rest. An invoice with an empty
		/// ConnectionBroker first takes the list's value.
		/// </summary>
		public void Update()
		{
			for (int nCount = 0; nCount < this.Count; nCount++)
			{	
				if (((cTradingInvoice)this[nCount]).HasChanged)
				{
					if (((cTradingInvoice)this[nCount]).ConnectionBroker == "")
						((cTradingInvoice)this[nCount]).ConnectionBroker = connectString;
					((cTradingInvoice)this[nCount]).Save();
				}
			}
		}

		public string ConnectionBroker
		{
			get
			{
				return connectString;
			}
			set
			{
				connectString = value;
			}
		}
	
		/// <summary>
		/// Hides the base Instance with a typed one; it only stores what is assigned and is not
		/// tied to any list position.
		/// </summary>
		new public cTradingInvoice Instance
		{
			get
			{
				return currentInstance;
			}
			set
			{
				currentInstance = value;
			}
		}
		
	}
}
