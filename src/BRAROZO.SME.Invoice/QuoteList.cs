/*
 * Fills a cTransactionList with cQuote objects read through QueryLibInvoice, either every quote or
 * only those of one contact, and finds a loaded quote by contact code, net value and date. Both
 * Populate overloads pass their reader to PopulateDetails, which maps each row's header columns
 * onto a new quote, appends it, and then loads the lines of each new quote.
 */
using System;
using System.Data.OleDb;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Contact;

namespace BRAROZO.SME.Invoice
{
	/// <summary>
	/// Summary description for QuoteList.
	/// </summary>
	public class cQuoteList : BRAROZO.SME.Invoice.cTransactionList
	{
    /// <summary>
    /// Populate the collection
    /// </summary>
    public new void Populate(string connectBroker)
    {
      // The new modifier hides the base Populate(string), so this version runs only when it is
      // called through a cQuoteList reference; a null reader adds nothing.
      OleDbDataReader objReader = QueryLibInvoice.SelectQuotes(connectBroker);
      if (objReader!=null)
        PopulateDetails(connectBroker, objReader);
      if (objReader != null && objReader.IsClosed == false)
        objReader.Close();
    }		
    /// <summary>
    /// Populate the collection
    /// </summary>
    public void Populate(string connectBroker, int nCustomerID)
    {
      // This follows the same flow as the unfiltered overload, with SelectQuotesByContact limiting
      // the rows to the given contact ID.
      OleDbDataReader objReader = QueryLibInvoice.SelectQuotesByContact(connectBroker, nCustomerID);
      if (objReader!=null)
        PopulateDetails(connectBroker, objReader);
      if (objReader != null && objReader.IsClosed == false)
        objReader.Close();
    }		

    /// <summary>
    /// Populates the collection
    /// </summary>
    private void PopulateDetails(string connectBroker, OleDbDataReader objReader)
    {
      // Each row becomes a new cQuote, and its lines are fetched with a separate query per quote,
      // once this reader is closed: each of those queries closes the pooled connection it shares.
      int first = Count;
      if (objReader!=null)
      {
        cQuote objDetails;
        // Rows are appended after any quotes already in the list, and first marks where the new
        // ones start so only they get their lines loaded; parse failures are not caught here and
        // reach the caller.
        while (objReader.Read())
        {
          objDetails = new cQuote(connectBroker);
          objDetails.Ongoing = Boolean.Parse(objReader[Resource.Ongoing].ToString());
          objDetails.Recurring = Boolean.Parse(objReader[Resource.Recurring].ToString());
          objDetails.QuoteID = int.Parse(objReader[Resource.QuoteID].ToString());
          objDetails.BasePaid =  double.Parse(objReader[Resource.BasePaid].ToString());
          objDetails.BaseQuoteNet = double.Parse(objReader[Resource.BaseTotalNet].ToString());
          objDetails.BaseVatTotal = double.Parse(objReader[Resource.BaseTotalVAT].ToString());
          objDetails.BaseQuoteTotal = double.Parse(objReader[Resource.BaseTotalGross].ToString());
          objDetails.ConvRate = double.Parse(objReader[Resource.ConvRate].ToString());
          objDetails.TransDate = DateTime.Parse(objReader[Resource.TransDate].ToString());
          objDetails.Status = int.Parse(objReader[Resource.Status].ToString());
          objDetails.CurrCode.CurrencyCode = objReader[Resource.CurrCode].ToString();
          objDetails.Contact.ContactID = int.Parse(objReader[Resource.ContactID].ToString());
          // Only SalesTrans is read here, whereas cQuote.Refresh prefers a nonzero PurchTrans; the
          // invoice number, discount, delivery address and LastChange are not loaded and keep
          // their defaults until Refresh.
          objDetails.TransactionNumber = int.Parse(objReader[Resource.SalesTrans].ToString());
          objDetails.Reference = objReader[Resource.Reference].ToString();
          objDetails.UserRef = objReader[Resource.UserRef].ToString();
          objDetails.Type = objReader[Resource.Type].ToString();
          objDetails.SubType = int.Parse(objReader[Resource.SubType].ToString());
          Add(objDetails);
        }
      }
      if (objReader != null && objReader.IsClosed == false)
        objReader.Close();
      for (int i = first; i < Count; i++)
        ((cQuote)this[i]).Lines.Populate(connectBroker, ((cQuote)this[i]).QuoteID);
    }
		/// <summary>
		/// Find a quote by contact code, net value and transaction date
		/// </summary>
		public cQuote this[string contactCode, double NetValue, DateTime transDate]
		{ 
			get
			{
				// Returns the first quote whose Contact.Code, BaseQuoteNet and TransDate all match
				// exactly, or null if none does; because the matches are exact, a net of 99.999999
				// does not match 100 and the date must agree to the tick, including the time of
				// day.
				for (int i=0;i<this.Count;i++)
					if (((cQuote)this[i]).Contact.Code==contactCode && ((cQuote)this[i]).BaseQuoteNet==NetValue && ((cQuote)this[i]).TransDate==transDate)
						return (cQuote)this[i]; 
				return null;
			}
		}		
  }
}
