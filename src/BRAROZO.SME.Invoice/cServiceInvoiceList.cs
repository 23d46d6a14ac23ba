using System;
using System.Collections;
using System.Data.OleDb;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Stock;
using BRAROZO.SME.Functions;

namespace BRAROZO.SME.Invoice
{
	/// <summary>
	/// Container for cServiceInvoice instances.
	/// </summary>
	public class cServiceInvoiceList : cSMEBindingList
	{
		private string connectString = "" ;
		private cServiceInvoice currentInstance = null ;

		/// <summary>
		/// Creates class instance to handle multiple invoices.
		/// </summary>
		public cServiceInvoiceList() : base( typeof ( BRAROZO.SME.Invoice.cServiceInvoice ))
		{
		}

		/// <summary>
		///		Handles populating an array of cServiceInvoice.
		///	</summary>
		///	<param name="connectBroker">
		///		String to connect to a database.
		///	</param>
		/// <example> This sample shows how you call the Populate method of this class.
		/// <code>
		/// BRAROZO.SME.Invoice.cServiceInvoiceList invList = new BRAROZO.SME.Invoice.cServiceInvoiceList ();
		/// invList.Populate ( connectionString );
		/// </code>
		/// <code language="VB">
		/// Dim invList As New BRAROZO.SME.Invoice.cServiceInvoiceList ()
		/// invList.Populate ( connectionString )
		/// </code>
		/// </example>
		public void Populate (string connectBroker)
		{
            // The list of all sales transactions is loaded; the reader is closed here as well in
            // case PopulateDetails did not close it.
            OleDbDataReader objReader = QueryLibInvoice.SelectSalesTrans(connectBroker);
            if (objReader != null)
                PopulateDetails(connectBroker, objReader);
            if (objReader != null && !objReader.IsClosed)
                objReader.Close();
		}

		/// <summary>
		///		Handles populating an array of cServiceInvoice.
		///	</summary>
		///	<param name="connectBroker">
		///		String to connect to a database.
		///	</param>
		/// <param name="nCustomerID">
		///		Customer for which to extract invoices.
		/// </param>
		/// <example> This sample shows how you call the Populate method of this class.
		/// <code>
		/// BRAROZO.SME.Invoice.cServiceInvoiceList invList = new BRAROZO.SME.Invoice.cServiceInvoiceList ();
		/// invList.Populate ( connectionString , customerID );
		/// </code>
		/// <code language="VB">
		/// Dim invList As New BRAROZO.SME.Invoice.cServiceInvoiceList ()
		/// invList.Populate ( connectionString , customerID )
		/// </code>
		/// </example>
		public void Populate (string connectBroker , int nCustomerID)
		{
            // Only the sales transactions of the given customer are loaded.
            OleDbDataReader objReader = QueryLibInvoice.SelectSalesTrans(connectBroker, nCustomerID);
            if (objReader != null)
                PopulateDetails(connectBroker, objReader);
            if (objReader != null && !objReader.IsClosed)
                objReader.Close();
		}


		/// <summary>
		///		Handles populating an array of cServiceInvoice.
		///	</summary>
		///	<param name="connectBroker">
		///		String to connect to a database.
		///	</param>
		///	<param name="objReader">
		///		Reader of the result set of various select queries.
		///	</param>
		private void PopulateDetails ( string connectBroker , OleDbDataReader objReader )
		{
			// Create temp collection to cache invoices.
			System.Collections.ArrayList objArray = new System.Collections.ArrayList () ;

			cServiceInvoice objInstance ;

			if ( objReader != null )
			{
				// All header rows are read first; lines and notes are loaded only after this
				// reader is closed, because each of those opens its own reader.
				while ( objReader.Read () )
				{
					objInstance = new cServiceInvoice ( connectBroker ) ;

                    objInstance.Ongoing = Boolean.Parse(objReader[Resource.Ongoing].ToString());
                    objInstance.Recurring = Boolean.Parse(objReader[Resource.Recurring].ToString());

                    objInstance.InvoiceID = Int32.Parse ( objReader [ Resource.InvoiceID ].ToString () ) ;

                    objInstance.BasePaid = Double.Parse ( objReader [ Resource.BasePaid ].ToString () ) ;
                    objInstance.BaseInvoiceNet = Double.Parse ( objReader [ Resource.BaseNet ].ToString () ) ;
                    objInstance.BaseVatTotal = Double.Parse ( objReader [ Resource.BaseVat ].ToString () ) ;
                    objInstance.BaseInvoiceTotal = Double.Parse ( objReader [ Resource.BaseGross ].ToString () ) ;
                    objInstance.ConvRate = Double.Parse ( objReader [ Resource.ConvRate ].ToString () ) ;
                    objInstance.TransDate = DateTime.Parse ( objReader [ Resource.TransDate ].ToString () ) ;
                    objInstance.Status = Int32.Parse ( objReader [ Resource.Status ].ToString () ) ;
                    objInstance.CurrCode.CurrencyCode = objReader [ Resource.CurrCode ].ToString () ;

                    objInstance.Contact.ContactID = Int32.Parse ( objReader [ Resource.ContactID ].ToString () ) ;
                    // Only the purchase transaction number column is read here, whereas Refresh
                    // falls back to the sales transaction number when it is 0.
                    objInstance.TransactionNumber = Int32.Parse ( objReader [ Resource.PurchTrans ].ToString () ) ;
                    objInstance.Reference = objReader [ Resource.Reference ].ToString () ;
                    objInstance.UserRef = objReader [ Resource.UserRef ].ToString () ;
                    if ( objReader [ Resource.LastChange ] != System.DBNull.Value )
                    {
                        objInstance.LastChange = DateTime.Parse(objReader[Resource.LastChange].ToString());
                    }

					objInstance.InvoiceNumber = Int32.Parse ( objReader [ Resource.InvoiceNumber ].ToString () ) ;
					objInstance.InvoiceReference = objReader [ Resource.InvoiceReference ].ToString () ;
					objInstance.LedgerTransactionNumber = Int32.Parse ( objReader [ Resource.LedgerTransNum ].ToString () ) ;
					objInstance.BaseDiscountValue = Double.Parse ( objReader [ Resource.DiscountAmount ].ToString () ) ;
					objInstance.DiscountCode.Code = objReader [ Resource.DiscountCode ].ToString () ;
					objInstance.DeliveryAddress.AddressContact = objReader [ Resource.DelAddressName ].ToString () ;
					objInstance.DeliveryAddress.Address1 = objReader [ Resource.DelAddress1 ].ToString () ;
					objInstance.DeliveryAddress.Address2 = objReader [ Resource.DelAddress2 ].ToString () ;
					objInstance.DeliveryAddress.Address3 = objReader [ Resource.DelAddress3 ].ToString () ;
					objInstance.DeliveryAddress.Town = objReader [ Resource.DelAddressTown ].ToString () ;
					objInstance.DeliveryAddress.County = objReader [ Resource.DelAddressCounty ].ToString () ;
					objInstance.DeliveryAddress.Postcode = objReader [ Resource.DelAddressPostCode ].ToString () ;
					objInstance.DeliveryAddress.Country = objReader [ Resource.DelAddressCountry ].ToString () ;
					

					// Each invoice is added both to the list and to a separate array, which is
					// then used to load the lines.
					this.Add ( objInstance ) ;
					objArray.Add ( objInstance ) ;
				}
			}
			if ( ( objReader != null ) && ( !objReader.IsClosed ) )
			{
				objReader.Close () ;
			}
			
			// Add the lines.
			foreach ( cServiceInvoice instance in objArray )
			{
				// Lines are loaded with the connection string passed to Populate.
				instance.Lines.Populate ( connectBroker , instance.InvoiceID ) ;
			}

			// Load narratives.
			OleDbDataReader objNarrs ;
			cNote note ;
			// Notes are loaded for every invoice in the list, including any that were already in
			// it before this call.
			foreach ( cServiceInvoice instance in this )
			{
				objNarrs = QueryLibInvoice.SelectNarratives ( connectBroker , instance.InvoiceID ) ;
				if ( objNarrs != null )
				{
					while ( objNarrs.Read () )
					{
						note = new cNote () ;
						note.Narrative = objNarrs [ "Body" ].ToString () ;
						note.Title = objNarrs [ "Title" ].ToString () ;
						instance.Narrative.Add ( note ) ;
					}
				}
				if ( ( objNarrs != null ) && ( !objNarrs.IsClosed ) )
				{
					objNarrs.Close () ;
				}
			}
		}
		
		/// <summary>
		///		Handles saving changed instances.
		///	</summary>
		/// <seealso cref="cSMEBindingList"/>
		public void Update ()
		{
			for ( int cnt = 0 ; cnt < this.Count ; cnt ++ )
			{
				// Only invoices flagged as changed are saved; each Save queues its own errors
				// instead of stopping the loop.
				if ( ((BRAROZO.SME.Invoice.cServiceInvoice)this [ cnt ]).HasChanged )
				{
					// Invoices with an empty connection string are given the list's one before
					// saving.
					if ( ((BRAROZO.SME.Invoice.cServiceInvoice)this [ cnt ]).ConnectionBroker == "" )
					{
						((BRAROZO.SME.Invoice.cServiceInvoice)this [ cnt ]).ConnectionBroker = connectString ;
					}
					((BRAROZO.SME.Invoice.cServiceInvoice)this [ cnt ]).Save () ;
				}
			}
		}

		/// <summary>
		/// Allows the list to share a database ConnectionBroker with an external instance of a different class.
		/// </summary>
		public string ConnectionBroker
		{
			get 
			{
				return connectString ;
			}
			set 
			{
				connectString = value ;
			}
		}

		/// <summary>
		/// Allows the consuming application to determine the last object to be populated by the various methods.
		/// </summary>
		public cServiceInvoice Instance
		{
			get{ return currentInstance ; }
			set{ currentInstance = value ; }
		}

	}
}
