/*
 * Builds OLE DB commands for contacts, business rules, balances, addresses, bank accounts and
 * notes, and runs most of them through dataLayer. Most save methods, and several selects, come in
 * two forms. One attaches the caller's open connection and transaction, so several writes can
 * share that transaction. The other passes a connection string to dataLayer. Select methods return
 * either an open data reader, which the caller must close, or an adapter with an unopened
 * connection for the caller to fill. The bank-account deletion check and the undelete run inline
 * SQL on a connection they open themselves; every other command names a stored procedure held in
 * Resource.
 */
using System;
using System.Data;
using System.Data.OleDb;
using BRAROZO.Core.DataAccess;
using System.Data.SqlClient;

namespace BRAROZO.SME.Contact
{
	/// <summary>
	/// Apart from an empty constructor, every member is static and no field is kept, so each call
	/// builds and configures its own command from scratch.
	/// </summary>
	internal class QueryLibContact
	{
		public QueryLibContact()
		{}

		#region Save Methods

		/// <summary>
		/// Inserts a contact when nContactID is 0 and otherwise updates that contact, on the
		/// caller's connection and transaction, and returns the contact's ID. An update returns the
		/// passed ID unchanged. An insert gets the new ID from a second procedure searched by code,
		/// and returns 0 if that search yields no row. None of the string arguments may be null,
		/// because each one's Length is read before it is used.
		/// </summary>
		public static int SaveContact(OleDbConnection oleConnection, OleDbTransaction oleTransaction, int nContactID, bool bCompany, 
			string sCode, string sName, string sPrimaryContact, 
			string sTelephone, string sFax, string sEmail, string sWeb, int PeriodCount, DateTime LastChange)
		{
			OleDbDataReader oleRdr;
			OleDbCommand oleCommand = new OleDbCommand();
			oleCommand.Connection = oleConnection;
			oleCommand.Transaction = oleTransaction;
			oleCommand.CommandType = CommandType.StoredProcedure;

			// Clamps the period count into the range 1 to 13 before it is sent. For example, 20
			// becomes 13, 0 or -3 become 1, and 7 passes through unchanged.
			if(PeriodCount > 13)
				PeriodCount = 13;
			else if(PeriodCount < 1)
				PeriodCount = 1;

			// Each string is cut to a fixed maximum, keeping its leading characters: code 10, name
			// and primary contact 50, telephone and fax 20, email 55, web 100. A 12-character code
			// "ABCDEFGHIJKL" is stored as "ABCDEFGHIJ", and the later ID lookup for an insert
			// searches on that shortened value.
			if(sCode.Length > 10) sCode = sCode.Substring(0, 10);
			if(sName.Length > 50) sName = sName.Substring(0,50);
			if(sPrimaryContact.Length > 50) sPrimaryContact = sPrimaryContact.Substring(0,50);
			if(sTelephone.Length > 20) sTelephone = sTelephone.Substring(0,20);
			if(sFax.Length > 20) sFax = sFax.Substring(0,20);
			if(sEmail.Length > 55) sEmail = sEmail.Substring(0,55);
			if(sWeb.Length > 100) sWeb = sWeb.Substring(0,100);

			// OLE DB binds procedure parameters by position, so the order of these Add calls must
			// match the procedure's parameter list. That is why the contact ID, needed only by the
			// update, is appended after all the shared fields rather than among them.
			oleCommand.Parameters.Add(Resource.paramContactCode, sCode);
			oleCommand.Parameters.Add(Resource.paramName, sName);
			oleCommand.Parameters.Add(Resource.paramPrimaryContact, sPrimaryContact);
			oleCommand.Parameters.Add(Resource.paramTelephone, sTelephone);
			oleCommand.Parameters.Add(Resource.paramFax, sFax);
			oleCommand.Parameters.Add(Resource.paramEmail, sEmail);
			// The company flag goes through ParseBool, so true is sent as -1 and false as 0.
			oleCommand.Parameters.Add(Resource.paramCompany, ParseBool(bCompany));
			oleCommand.Parameters.Add(Resource.paramWeb, sWeb);
			oleCommand.Parameters.Add(Resource.paramCompanyPeriod, PeriodCount);
			// The last-change time is sent as text, not as a DateTime. It is built from the
			// current culture's long date pattern and long time pattern joined by a single space,
			// so the exact string depends on the thread culture.
			oleCommand.Parameters.Add(Resource.paramLastChange, LastChange.ToLongDateString() + " " + LastChange.ToLongTimeString());

			// A zero ID signals a new contact. Any other value, including a negative one, is
			// treated as an existing contact and sent to the update procedure.
			if(nContactID != 0)
			{
				oleCommand.CommandText = Resource.UpdateContact;
				oleCommand.Parameters.Add(Resource.paramContactID, nContactID);
			}
			else
			{
				oleCommand.CommandText = Resource.InsertContact;
			}

			// The reader returned for the insert or update is never read; it is closed here so the
			// connection is free for the ID lookup that may follow.
			oleRdr = dataLayer.ExecuteOLEReader(oleCommand);
			if(oleRdr != null && oleRdr.IsClosed == false)
				oleRdr.Close();

			// select the maxium contact ID
			if(nContactID == 0)
			{
				// The ID lookup gets its own command on the same connection and transaction, and it
				// is keyed on the truncated code. The code therefore needs to identify the new
				// row.
				oleCommand = new OleDbCommand(Resource.SelectMaxContact);
				oleCommand.Connection = oleConnection;
				oleCommand.Transaction = oleTransaction;
				oleCommand.CommandType = CommandType.StoredProcedure;
				oleCommand.Parameters.Add(Resource.paramCode, sCode);
			
				oleRdr = dataLayer.ExecuteOLEReader(oleCommand);
				// If dataLayer returns no reader for the lookup, nContactID is still 0, and that 0
				// is what the method returns.
				if(oleRdr != null)
				{
					// When the lookup produces no row, the reader is closed and 0 is returned,
					// which is the same value the caller uses to request an insert.
					if(!oleRdr.Read())
					{
						if(oleRdr != null && oleRdr.IsClosed == false)
							oleRdr.Close();

						return 0;
					}

					// The ID column is read through its string form and parsed. A DBNull value
					// turns into an empty string, on which int.Parse throws FormatException.
					nContactID = int.Parse(oleRdr[Resource.MaxContact].ToString());

					if(oleRdr != null && oleRdr.IsClosed == false)
						oleRdr.Close();
				}
			}

			return nContactID;
		}

		/// <summary>
		/// Writes a contact's business-rule record on the caller's connection and transaction, and
		/// returns -1 on every path that completes. newContact chooses the insert procedure or the
		/// update procedure; in both cases the same set of shared fields is sent.
		/// </summary>
		public static int SaveBusinessRules(OleDbConnection oleConnection, OleDbTransaction oleTransaction, bool newContact, int nContactID, string sCat1, string sCat2, string sVATNo, string 
			sECCode, string sCurrCode, double dPurchCreditLimit, double dSalesCreditLimit, DateTime dtLastInv, string sPSDisc, string nVATNo, int nNominalID, bool bCustomer, bool bSupplier, 
			bool bBank, string sReportingCurrCode)
		{
			OleDbDataReader oleRdr;

			OleDbCommand oleCommand = new OleDbCommand();
			oleCommand.Connection = oleConnection;
			oleCommand.Transaction = oleTransaction;
			oleCommand.CommandType = CommandType.StoredProcedure;
			
			// A last-invoice date in or before the year 1900 is replaced by 1 January 1899. An
			// unset DateTime, whose year is 1, therefore goes out as 1899-01-01 rather than year
			// 1.
			if(dtLastInv.Year <= 1900) dtLastInv = new DateTime(1899, 1, 1);

			// For an insert the contact ID leads the parameter list; for an update it trails it,
			// because parameters bind by position. The command text is set in two places, before
			// and after the shared parameters, to put the ID in the right slot for each procedure.
			if(newContact)
			{
				oleCommand.CommandText = Resource.InsertBusinessRules;
				oleCommand.Parameters.Add(Resource.paramContactID, nContactID);
			}

			oleCommand.Parameters.Add(Resource.paramCat1, sCat1);
			oleCommand.Parameters.Add(Resource.paramCat2, sCat2);
			oleCommand.Parameters.Add(Resource.paramVATNumber, sVATNo);
			oleCommand.Parameters.Add(Resource.paramEECCode, sECCode);
			oleCommand.Parameters.Add(Resource.paramCurrCode, sCurrCode);
			oleCommand.Parameters.Add(Resource.paramPurchCreditLimit, dPurchCreditLimit);
			oleCommand.Parameters.Add(Resource.paramSalesCreditLimit, dSalesCreditLimit);
			oleCommand.Parameters.Add(Resource.paramPSDiscount, sPSDisc);
			oleCommand.Parameters.Add(Resource.paramNominalID, nNominalID);
			// Each role flag becomes -1 or 0 through ParseBool, and Convert.ToInt32 returns that
			// int value unchanged.
			oleCommand.Parameters.Add(Resource.paramCustomer, Convert.ToInt32(ParseBool(bCustomer)));
			oleCommand.Parameters.Add(Resource.paramSupplier, Convert.ToInt32(ParseBool(bSupplier)));
			oleCommand.Parameters.Add(Resource.paramBank, Convert.ToInt32(ParseBool(bBank)));
			oleCommand.Parameters.Add(Resource.paramReportingCurrCode, sReportingCurrCode);
			// The last-invoice date is sent as a short date string in the current culture, so any
			// time of day is dropped.
			oleCommand.Parameters.Add(Resource.paramLastInvoiceDate, dtLastInv.ToShortDateString());

			if(!newContact)
			{
				oleCommand.CommandText = Resource.UpdateBusinessRules;
				oleCommand.Parameters.Add(Resource.paramContactID, nContactID);
			}

			oleRdr = dataLayer.ExecuteOLEReader(oleCommand);
			if(oleRdr != null && oleRdr.IsClosed == false)
				oleRdr.Close();

			return -1;
		}

		/// <summary>
		/// Inserts or updates one balance row on the caller's connection and transaction; the row
		/// is identified by contact ID and balance type. The eleven amounts are sent in one fixed
		/// order for both procedures. For an insert the ID and type come before the amounts, and
		/// for an update they come after, to match positional binding. Returns 0 when dataLayer
		/// hands back no reader and -1 otherwise.
		/// </summary>
		public static int SaveBalances(OleDbConnection oleConnection, OleDbTransaction oleTransaction, bool newContact, int nContactID, string sBalType, 
			double dBalTM, double dBalM1, double dBalM2, double dBalM3, double dBalNow, double dToYTD, double dToLY, 
			double dToAT, double dToTM, double dToEE, double dUnallocated)
		{
			OleDbCommand oleCommand = new OleDbCommand();
			oleCommand.CommandType = CommandType.StoredProcedure;
			oleCommand.Connection =oleConnection;
			oleCommand.Transaction = oleTransaction;

			if(newContact)
			{
				oleCommand.CommandText = Resource.InsertBalances;
				oleCommand.Parameters.Add(Resource.paramContactID, nContactID);
				oleCommand.Parameters.Add(Resource.paramBalanceType, sBalType);
			}

			oleCommand.Parameters.Add(Resource.paramBalTM, dBalTM);
			oleCommand.Parameters.Add(Resource.paramBalM1, dBalM1);
			oleCommand.Parameters.Add(Resource.paramBalM2, dBalM2);
			oleCommand.Parameters.Add(Resource.paramBalM3, dBalM3);
			oleCommand.Parameters.Add(Resource.paramBalNow, dBalNow);
			oleCommand.Parameters.Add(Resource.paramToYTD, dToYTD);
			oleCommand.Parameters.Add(Resource.paramToLY, dToLY);
			oleCommand.Parameters.Add(Resource.paramToAT, dToAT);
			oleCommand.Parameters.Add(Resource.paramToTM, dToTM);
			oleCommand.Parameters.Add(Resource.paramToEE, dToEE);
			oleCommand.Parameters.Add(Resource.paramUnallocated, dUnallocated);

			if(!newContact)
			{
				oleCommand.CommandText = Resource.UpdateBalances;
				oleCommand.Parameters.Add(Resource.paramContactID, nContactID);
				oleCommand.Parameters.Add(Resource.paramBalanceType, sBalType);
			}

			OleDbDataReader oleRdr = dataLayer.ExecuteOLEReader(oleCommand);
			if(oleRdr != null && oleRdr.IsClosed == false)
				oleRdr.Close();

			if(oleRdr == null)
			{
				if(oleRdr != null && oleRdr.IsClosed == false)
					oleRdr.Close();

				return 0;
			}

			return -1;
		}

        /// <summary>
        /// Inserts or updates an address for a contact on the caller's connection and transaction,
        /// and returns an address ID. Every field, starting with the contact ID, is added first;
        /// the address ID is appended last, and only for an update. Unlike the contact save, the
        /// strings are passed without truncation. The default flag is sent as a bool rather than
        /// through ParseBool.
        /// </summary>
        public static int SaveAddress( OleDbConnection oleConnection, OleDbTransaction oleTransaction, bool newAddress, int nAddressID, int nContactID, 
            string sDescription, string sAddress1, string sAddress2, string sAddress3, string sTown, string sCounty, string sPostCode, string sCountry, 
            string sAddressContact, string sTelephone, string sFax, string sEMail, bool bIsDefault )
        {
            OleDbDataReader oleRdr;

            OleDbCommand oleCommand = new OleDbCommand();
            oleCommand.Connection = oleConnection;
            oleCommand.Transaction = oleTransaction;
            oleCommand.CommandType = CommandType.StoredProcedure;

            oleCommand.Parameters.Add( Resource.paramContactID, nContactID );
            oleCommand.Parameters.Add( Resource.paramDescription, sDescription );
            oleCommand.Parameters.Add( Resource.paramAddress1, sAddress1 );
            oleCommand.Parameters.Add( Resource.paramAddress2, sAddress2 );
            oleCommand.Parameters.Add( Resource.paramAddress3, sAddress3 );
            oleCommand.Parameters.Add( Resource.paramTown, sTown );
            oleCommand.Parameters.Add( Resource.paramCounty, sCounty );
            oleCommand.Parameters.Add( Resource.paramPostCode, sPostCode );
            oleCommand.Parameters.Add( Resource.paramCountry, sCountry );
            oleCommand.Parameters.Add( Resource.paramAddressContact, sAddressContact );
            oleCommand.Parameters.Add( Resource.paramTelephone, sTelephone );
            oleCommand.Parameters.Add( Resource.paramFax, sFax );
            oleCommand.Parameters.Add( Resource.paramEmail, sEMail );
            oleCommand.Parameters.Add( Resource.paramIsDefault, bIsDefault );

            // newAddress alone decides which procedure runs. The ID lookup further down depends on
            // nAddressID instead.
            if ( newAddress )
            {
                oleCommand.CommandText = Resource.InsertAddress;
            }
            else
            {
                oleCommand.Parameters.Add( Resource.paramAddressID, nAddressID );
                oleCommand.CommandText = Resource.UpdateAddress;
            }

            oleRdr = dataLayer.ExecuteOLEReader( oleCommand );
            if ( oleRdr != null && oleRdr.IsClosed == false )
                oleRdr.Close();

            // select the maxium address ID
            if ( nAddressID == 0 )
            {
                // The lookup runs whenever nAddressID is 0, whether or not newAddress is set, so
                // an insert should pass 0 to get the new ID back. It reuses the same command,
                // keeping every parameter already added and changing only the procedure name.
                oleCommand.CommandText = Resource.SelectMaxAddress;
                oleRdr = dataLayer.ExecuteOLEReader( oleCommand );
                if ( oleRdr != null )
                {
                    // No row from the lookup closes the reader and returns 0.
                    if ( !oleRdr.Read() )
                    {
                        if ( oleRdr != null && oleRdr.IsClosed == false )
                            oleRdr.Close();

                        return 0;
                    }

                    int nNewAddressID = 0;
                    // As with contacts, the ID is parsed from the column's string form, so a
                    // DBNull value makes int.Parse throw.
                    nNewAddressID = int.Parse( oleRdr[ Resource.MaxAddress ].ToString() );

                    if ( oleRdr != null && oleRdr.IsClosed == false )
                        oleRdr.Close();

                    return nNewAddressID;
                }
            }
            
            // Returned for updates with a non-zero ID, and when no reader came back from the
            // lookup.
            return nAddressID;
        }

        #endregion

        #region Save Methods without Connection Object

        /// <summary>
        /// Same contact insert-or-update as the transactional overload, but no connection or
        /// transaction is set on the command. The connection string goes to dataLayer for each
        /// step, so the insert and the ID lookup are two separate dataLayer calls with no
        /// transaction attached.
        /// </summary>
        public static int SaveContact(string sdbConnect, int nContactID, bool bCompany, 
            string sCode, string sName, string sPrimaryContact, 
            string sTelephone, string sFax, string sEmail, string sWeb, int PeriodCount, DateTime LastChange)
        {
            OleDbDataReader oleRdr;
            OleDbCommand oleCommand = new OleDbCommand();

            oleCommand.CommandType = CommandType.StoredProcedure;

            // Uses the same 1 to 13 clamp and the same truncation lengths as the transactional
            // overload. Change both copies together, or the two paths will store different values
            // for the same input.
            if (PeriodCount > 13)
                PeriodCount = 13;
            else if (PeriodCount < 1)
                PeriodCount = 1;

            if (sCode.Length > 10) sCode = sCode.Substring(0, 10);
            if (sName.Length > 50) sName = sName.Substring(0, 50);
            if (sPrimaryContact.Length > 50) sPrimaryContact = sPrimaryContact.Substring(0, 50);
            if (sTelephone.Length > 20) sTelephone = sTelephone.Substring(0, 20);
            if (sFax.Length > 20) sFax = sFax.Substring(0, 20);
            if (sEmail.Length > 55) sEmail = sEmail.Substring(0, 55);
            if (sWeb.Length > 100) sWeb = sWeb.Substring(0, 100);

            oleCommand.Parameters.Add(Resource.paramContactCode, sCode);
            oleCommand.Parameters.Add(Resource.paramName, sName);
            oleCommand.Parameters.Add(Resource.paramPrimaryContact, sPrimaryContact);
            oleCommand.Parameters.Add(Resource.paramTelephone, sTelephone);
            oleCommand.Parameters.Add(Resource.paramFax, sFax);
            oleCommand.Parameters.Add(Resource.paramEmail, sEmail);
            oleCommand.Parameters.Add(Resource.paramCompany, ParseBool(bCompany));
            oleCommand.Parameters.Add(Resource.paramWeb, sWeb);
            oleCommand.Parameters.Add(Resource.paramCompanyPeriod, PeriodCount);
            oleCommand.Parameters.Add(Resource.paramLastChange, LastChange.ToLongDateString() + " " + LastChange.ToLongTimeString());

            if (nContactID != 0)
            {
                oleCommand.CommandText = Resource.UpdateContact;
                oleCommand.Parameters.Add(Resource.paramContactID, nContactID);
            }
            else
            {
                oleCommand.CommandText = Resource.InsertContact;
            }

            oleRdr = dataLayer.ExecuteOLEReader(sdbConnect, oleCommand);
            if (oleRdr != null && oleRdr.IsClosed == false)
                oleRdr.Close();

            // select the maxium contact ID
            if (nContactID == 0)
            {
                // The lookup again uses a fresh command searched by the truncated code, so a code
                // longer than 10 characters is looked up by its first 10 characters.
                oleCommand = new OleDbCommand(Resource.SelectMaxContact);
                oleCommand.CommandType = CommandType.StoredProcedure;
                oleCommand.Parameters.Add(Resource.paramCode, sCode);

                oleRdr = dataLayer.ExecuteOLEReader(sdbConnect, oleCommand);
                if (oleRdr != null)
                {
                    if (!oleRdr.Read())
                    {
                        if (oleRdr != null && oleRdr.IsClosed == false)
                            oleRdr.Close();

                        return 0;
                    }

                    nContactID = int.Parse(oleRdr[Resource.MaxContact].ToString());

                    if (oleRdr != null && oleRdr.IsClosed == false)
                        oleRdr.Close();
                }
            }

            return nContactID;
        }

        /// <summary>
        /// Connection-string form of the business-rules save. The parameter order, the 1899 date
        /// floor, the -1 flag encoding and the -1 return are the same as in the transactional
        /// overload.
        /// </summary>
        public static int SaveBusinessRules(string sdbConnect, bool newContact, int nContactID, string sCat1, string sCat2, string sVATNo, string
            sECCode, string sCurrCode, double dPurchCreditLimit, double dSalesCreditLimit, DateTime dtLastInv, string sPSDisc, string nVATNo,
            int nNominalID, bool bCustomer, bool bSupplier, bool bBank, string sReportingCurrCode)
        {
            OleDbDataReader oleRdr;

            OleDbCommand oleCommand = new OleDbCommand();
            oleCommand.CommandType = CommandType.StoredProcedure;

            if (dtLastInv.Year <= 1900) dtLastInv = new DateTime(1899, 1, 1);

            if (newContact)
            {
                oleCommand.CommandText = Resource.InsertBusinessRules;
                oleCommand.Parameters.Add(Resource.paramContactID, nContactID);
            }

            oleCommand.Parameters.Add(Resource.paramCat1, sCat1);
            oleCommand.Parameters.Add(Resource.paramCat2, sCat2);
            oleCommand.Parameters.Add(Resource.paramVATNumber, sVATNo);
            oleCommand.Parameters.Add(Resource.paramEECCode, sECCode);
            oleCommand.Parameters.Add(Resource.paramCurrCode, sCurrCode);
            oleCommand.Parameters.Add(Resource.paramPurchCreditLimit, dPurchCreditLimit);
            oleCommand.Parameters.Add(Resource.paramSalesCreditLimit, dSalesCreditLimit);
            oleCommand.Parameters.Add(Resource.paramPSDiscount, sPSDisc);
            oleCommand.Parameters.Add(Resource.paramNominalID, nNominalID);
            oleCommand.Parameters.Add(Resource.paramCustomer, Convert.ToInt32(ParseBool(bCustomer)));
            oleCommand.Parameters.Add(Resource.paramSupplier, Convert.ToInt32(ParseBool(bSupplier)));
            oleCommand.Parameters.Add(Resource.paramBank, Convert.ToInt32(ParseBool(bBank)));
            oleCommand.Parameters.Add(Resource.paramReportingCurrCode, sReportingCurrCode);
            oleCommand.Parameters.Add(Resource.paramLastInvoiceDate, dtLastInv.ToShortDateString());

            if (!newContact)
            {
                oleCommand.CommandText = Resource.UpdateBusinessRules;
                oleCommand.Parameters.Add(Resource.paramContactID, nContactID);
            }

            oleRdr = dataLayer.ExecuteOLEReader(sdbConnect, oleCommand);
            if (oleRdr != null && oleRdr.IsClosed == false)
                oleRdr.Close();

            return -1;
        }

        /// <summary>
        /// Connection-string form of the balance save. It uses the same positional order for insert
        /// and update and the same 0 or -1 return.
        /// </summary>
        public static int SaveBalances(string sdbConnect, bool newContact, int nContactID, string sBalType,
            double dBalTM, double dBalM1, double dBalM2, double dBalM3, double dBalNow, double dToYTD, double dToLY,
            double dToAT, double dToTM, double dToEE, double dUnallocated)
        {
            OleDbCommand oleCommand = new OleDbCommand();
            oleCommand.CommandType = CommandType.StoredProcedure;

            if (newContact)
            {
                oleCommand.CommandText = Resource.InsertBalances;
                oleCommand.Parameters.Add(Resource.paramContactID, nContactID);
                oleCommand.Parameters.Add(Resource.paramBalanceType, sBalType);
            }

            oleCommand.Parameters.Add(Resource.paramBalTM, dBalTM);
            oleCommand.Parameters.Add(Resource.paramBalM1, dBalM1);
            oleCommand.Parameters.Add(Resource.paramBalM2, dBalM2);
            oleCommand.Parameters.Add(Resource.paramBalM3, dBalM3);
            oleCommand.Parameters.Add(Resource.paramBalNow, dBalNow);
            oleCommand.Parameters.Add(Resource.paramToYTD, dToYTD);
            oleCommand.Parameters.Add(Resource.paramToLY, dToLY);
            oleCommand.Parameters.Add(Resource.paramToAT, dToAT);
            oleCommand.Parameters.Add(Resource.paramToTM, dToTM);
            oleCommand.Parameters.Add(Resource.paramToEE, dToEE);
            oleCommand.Parameters.Add(Resource.paramUnallocated, dUnallocated);

            if (!newContact)
            {
                oleCommand.CommandText = Resource.UpdateBalances;
                oleCommand.Parameters.Add(Resource.paramContactID, nContactID);
                oleCommand.Parameters.Add(Resource.paramBalanceType, sBalType);
            }

            OleDbDataReader oleRdr = dataLayer.ExecuteOLEReader(sdbConnect, oleCommand);
            if (oleRdr != null && oleRdr.IsClosed == false)
                oleRdr.Close();

            if (oleRdr == null)
            {
                if (oleRdr != null && oleRdr.IsClosed == false)
                    oleRdr.Close();

                return 0;
            }

            return -1;
        }

        /// <summary>
        /// Connection-string form of the address save. The ID lookup again depends on nAddressID
        /// being 0, and it reuses the command built for the insert or update along with its
        /// parameters.
        /// </summary>
        public static int SaveAddress(string sdbConnect, bool newAddress, int nAddressID, int nContactID,
            string sDescription, string sAddress1, string sAddress2, string sAddress3, string sTown, string sCounty, string sPostCode, string sCountry,
            string sAddressContact, string sTelephone, string sFax, string sEMail, bool bIsDefault)
        {
            OleDbDataReader oleRdr;

            OleDbCommand oleCommand = new OleDbCommand();
            oleCommand.CommandType = CommandType.StoredProcedure;

            oleCommand.Parameters.Add(Resource.paramContactID, nContactID);
            oleCommand.Parameters.Add(Resource.paramDescription, sDescription);
            oleCommand.Parameters.Add(Resource.paramAddress1, sAddress1);
            oleCommand.Parameters.Add(Resource.paramAddress2, sAddress2);
            oleCommand.Parameters.Add(Resource.paramAddress3, sAddress3);
            oleCommand.Parameters.Add(Resource.paramTown, sTown);
            oleCommand.Parameters.Add(Resource.paramCounty, sCounty);
            oleCommand.Parameters.Add(Resource.paramPostCode, sPostCode);
            oleCommand.Parameters.Add(Resource.paramCountry, sCountry);
            oleCommand.Parameters.Add(Resource.paramAddressContact, sAddressContact);
            oleCommand.Parameters.Add(Resource.paramTelephone, sTelephone);
            oleCommand.Parameters.Add(Resource.paramFax, sFax);
            oleCommand.Parameters.Add(Resource.paramEmail, sEMail);
            oleCommand.Parameters.Add(Resource.paramIsDefault, bIsDefault);

            if (newAddress)
            {
                oleCommand.CommandText = Resource.InsertAddress;
            }
            else
            {
                oleCommand.Parameters.Add(Resource.paramAddressID, nAddressID);
                oleCommand.CommandText = Resource.UpdateAddress;
            }

            oleRdr = dataLayer.ExecuteOLEReader(sdbConnect, oleCommand);
            if (oleRdr != null && oleRdr.IsClosed == false)
                oleRdr.Close();

            // select the maxium address ID
            if (nAddressID == 0)
            {
                oleCommand.CommandText = Resource.SelectMaxAddress;
                oleRdr = dataLayer.ExecuteOLEReader(sdbConnect, oleCommand);
                if (oleRdr != null)
                {
                    if (!oleRdr.Read())
                    {
                        if (oleRdr != null && oleRdr.IsClosed == false)
                            oleRdr.Close();

                        return 0;
                    }

                    int nNewAddressID = 0;
                    nNewAddressID = int.Parse(oleRdr[Resource.MaxAddress].ToString());

                    if (oleRdr != null && oleRdr.IsClosed == false)
                        oleRdr.Close();

                    return nNewAddressID;
                }
            }

            return nAddressID;
        }

        #endregion

        #region Bank Account SaveBankAccount

        /// <summary>
        /// Reports whether a soft-deleted bank account row already exists for this contact,
        /// nominal, sort code and account number. It runs inline SQL on a connection it opens and
        /// closes itself. A row counts as deleted when Deleted is -1, the value ParseBool uses for
        /// true. A count of 0 gives false, 1 gives true, and 2 or more throws ApplicationException
        /// as a duplicate entry.
        /// </summary>
        public static bool HasBankAcBeenPreviouslyDeleted(string sdbConnect, int nContactID, int nNominalID, 
			string sSortCode, string sAccNo)
		{
			bool bDeleted = false;

			Int32 iResult = 0;

			OleDbCommand oCmd = new OleDbCommand();
			// The two integer IDs are written into the SQL text as decimal strings. The sort code
			// and account number go through ? placeholders, which OLE DB fills by position, so the
			// two Add calls below must stay in sort-code-then-account-number order.
			oCmd.CommandText = "SELECT COUNT(ContactID) " +
				"FROM tblBankAccount " +
				"WHERE ContactID = " + nContactID.ToString() +
				" AND NominalID = " + nNominalID.ToString() +
				" AND SortCode = ?" +
				" AND AccNo = ?" +
				" AND Deleted = -1";
			// A null sort code or account number is sent as an empty string. It then matches only
			// rows whose stored value is empty, because SQL equality never matches NULL.
			oCmd.Parameters.Add("pSortCode", sSortCode ?? string.Empty);
			oCmd.Parameters.Add("pAccNo", sAccNo ?? string.Empty);
			
			OleDbConnection oleConnect  = new OleDbConnection(sdbConnect);
			
			try
			{
				oCmd.Connection = oleConnect;
				oleConnect.Open();	
				
				// COUNT always yields one row, so ExecuteScalar returns the number. The unboxing
				// cast requires the provider to return it as Int32; any other numeric type throws
				// InvalidCastException.
				iResult = (int)oCmd.ExecuteScalar();
			}
			catch (System.Data.OleDb.OleDbException oleEx)
			{
                // Only OleDbException is wrapped, in an ApplicationException that names this
                // method; any other exception propagates unchanged.
                throw new System.ApplicationException("Failed to query database: HasBankAcBeenPreviouslyDeleted", oleEx);
            }
			finally
			{
				// Closes the connection only if Open succeeded. The command and connection are
				// disposed on every path, including when the exception above is thrown.
				if(oleConnect.State == ConnectionState.Open)	
					oleConnect.Close();

                oCmd.Dispose();
                oleConnect.Dispose();
			}
			
			bool bDuplicated = false;

			// For example, iResult 0 leaves both flags false, and 1 sets only bDeleted. A value of
			// 2 sets both flags, and the duplicate check below then throws before anything is
			// returned.
			if (iResult > 1)
				bDuplicated = true;

			if (iResult >= 1)
				bDeleted = true;

			if (bDuplicated)
                throw new System.ApplicationException("Duplicate bank account entry, contact BRAROZO support");

			return bDeleted;
        }

		/// <summary>
		/// Clears the Deleted flag on every tblBankAccount row that matches the contact, nominal,
		/// sort code and account number, using inline SQL on its own connection. It returns
		/// nContactID whether zero, one or several rows changed.
		/// </summary>
		public static int UndeleteBankAccount(string sdbConnect, int nContactID, int nNominalID, 
			string sSortCode, string sAccNo, DateTime pdtLastChange)
		{
			OleDbCommand oCmd = new OleDbCommand();
			oCmd.CommandText = "UPDATE tblBankAccount SET " +
				"Deleted = 0 " +
				"WHERE ContactID = " + nContactID.ToString() +
				" AND NominalID = " + nNominalID.ToString() +
				" AND SortCode = ?" +
				" AND AccNo = ?";
			// Uses the same null-to-empty substitution and placeholder order as the deletion
			// check, so the two statements select the same rows for the same arguments.
			oCmd.Parameters.Add("pSortCode", sSortCode ?? string.Empty);
			oCmd.Parameters.Add("pAccNo", sAccNo ?? string.Empty);

			OleDbConnection oleConnect  = new OleDbConnection(sdbConnect);
			
			try
			{
				oCmd.Connection = oleConnect;
				oleConnect.Open();			
				oCmd.ExecuteNonQuery();
			}
			catch (System.Data.OleDb.OleDbException oleEx)
			{	
                // An OleDbException from opening or executing is wrapped here; the finally block
                // still closes and disposes the command and connection.
                throw new System.ApplicationException("Undeleting the bank account failed", oleEx);
			}
			finally
			{
				if(oleConnect.State == ConnectionState.Open)	
					oleConnect.Close();

                oCmd.Dispose();
                oleConnect.Dispose();
			}

			return nContactID;
		}

		/// <summary>
		/// Inserts or updates a bank account through dataLayer with a connection string, and
		/// returns nContactID unchanged. The nominal ID always goes first, under the literal name
		/// pnNominalID. An insert then adds the contact ID before the shared fields. An update adds
		/// the contact ID and the previous nominal ID after them, so that procedure receives both
		/// the new and the old nominal ID.
		/// </summary>
		public static int SaveBankAccount(string sdbConnect, bool newBank, int nContactID, int nNominalID, string sSortCode,
			string sAccNo, int nAccType, double dCurBal, double dRecBal, string sRollNo, int iOldNominalID, bool bTransactionsPosted, DateTime pdtLastChange)
		{
			OleDbDataReader oleRdr;

			OleDbCommand oleCommand = new OleDbCommand();
			
			oleCommand.CommandType = CommandType.StoredProcedure;

			// The sort code, account number and roll number are cut to 8, 10 and 18 characters,
			// and none of them may be null. A 10-character sort code keeps its first 8 characters.
			if (sSortCode.Length > 8) sSortCode = sSortCode.Substring(0, 8);
			if (sAccNo.Length > 10) sAccNo = sAccNo.Substring(0,10);
			if (sRollNo.Length > 18) sRollNo = sRollNo.Substring(0,18);

			if (newBank)
			{
				oleCommand.CommandText = Resource.InsertBankAccount;
				oleCommand.Parameters.Add("pnNominalID", nNominalID);
				oleCommand.Parameters.Add(Resource.paramContactID, nContactID);
			}
			else
			{
				oleCommand.CommandText = Resource.UpdateBankAccount;
				oleCommand.Parameters.Add("pnNominalID", nNominalID);
			}
			
			oleCommand.Parameters.Add(Resource.paramSortCode, sSortCode);
			oleCommand.Parameters.Add(Resource.paramAccountNumber, sAccNo);
			oleCommand.Parameters.Add(Resource.paramAccountType, nAccType);
			oleCommand.Parameters.Add(Resource.paramCurrentBalance, dCurBal);
			oleCommand.Parameters.Add(Resource.paramReconciledBalance, dRecBal);
			oleCommand.Parameters.Add(Resource.paramRollNo, sRollNo);
			// The transactions-posted flag goes out as -1 or 0 through ParseBool.
			oleCommand.Parameters.Add(Resource.paramTransactionsPosted, ParseBool(bTransactionsPosted));
			// Built in the same culture-dependent long date and long time format as the contact's
			// last-change value.
			oleCommand.Parameters.Add(Resource.paramLastChange, pdtLastChange.ToLongDateString() + " " + pdtLastChange.ToLongTimeString());

			if (!newBank)
			{
				oleCommand.Parameters.Add(Resource.paramContactID, nContactID);
				oleCommand.Parameters.Add(Resource.paramOldNominalID, iOldNominalID);
			}

			oleRdr = dataLayer.ExecuteOLEReader(sdbConnect, oleCommand);
			if (oleRdr != null && oleRdr.IsClosed == false)
				oleRdr.Close();

			return nContactID;
		}

		#endregion

		#region Select Methods

		/// <summary>
		/// Returns an open reader for the contact with this ID, or null when dataLayer returns no
		/// reader or the result has no rows. HasRows does not advance the reader, so the caller
		/// starts before the first row. The caller owns a non-null reader and must close it; in the
		/// empty case the reader is closed here.
		/// </summary>
		public static OleDbDataReader SelectContact(string sdbConnect, int nContactID)
		{
			OleDbDataReader oleRdr;
			OleDbCommand oleCommand = new OleDbCommand();
			oleCommand.CommandType = CommandType.StoredProcedure;

			oleCommand.CommandText = Resource.SelectContactByID;
			oleCommand.Parameters.Add(Resource.paramContactID, nContactID);

			oleRdr = dataLayer.ExecuteOLEReader(sdbConnect, oleCommand);
			if(oleRdr != null)
			{
				if(!oleRdr.HasRows)
				{	
					if(oleRdr != null && oleRdr.IsClosed == false)
						oleRdr.Close();

					return null;
				}
				else
				return oleRdr;
			}
			else
				return null;
		}

		/// <summary>
		/// Same reader-or-null pattern, searched by contact code. The code is sent as given,
		/// without the 10-character cut that SaveContact applies.
		/// </summary>
		public static OleDbDataReader SelectContact(string sdbConnect, string sContactCode)
		{
			OleDbDataReader oleRdr;
			OleDbCommand oleCommand = new OleDbCommand();
			oleCommand.CommandType = CommandType.StoredProcedure;

			oleCommand.CommandText = Resource.SelectContactByCode;
			oleCommand.Parameters.Add(Resource.paramCode, sContactCode);

			oleRdr = dataLayer.ExecuteOLEReader(sdbConnect, oleCommand);
			if(oleRdr != null)
			{
				if(!oleRdr.HasRows)
				{	
					if(oleRdr != null && oleRdr.IsClosed == false)
						oleRdr.Close();

					return null;
				}
				else
				return oleRdr;
			}
			else
				return null;
		}

		/// <summary>
		/// Returns an adapter over the all-contacts procedure with an unopened connection. Nothing
		/// runs until the caller fills the adapter, and Fill opens and closes a closed connection
		/// itself.
		/// </summary>
		public static OleDbDataAdapter SelectContacts(string sdbConnect)
		{
			OleDbConnection connect = new OleDbConnection(sdbConnect);
			OleDbCommand cmd = new OleDbCommand(Resource.SelectContactsAll, connect);

			cmd.CommandType = CommandType.StoredProcedure;

			return new OleDbDataAdapter(cmd);
		}

		/// <summary>
		/// Same reader-or-null pattern as SelectContact, for a procedure that takes no parameters.
		/// </summary>
		public static OleDbDataReader SelectCompany(string sdbConnect)
		{
			OleDbDataReader oleRdr;
			OleDbCommand oleCommand = new OleDbCommand();
			oleCommand.CommandType = CommandType.StoredProcedure;

			oleCommand.CommandText = Resource.SelectCompany;

			oleRdr = dataLayer.ExecuteOLEReader(sdbConnect, oleCommand);
			if(oleRdr != null)
			{
				if(!oleRdr.HasRows)
				{	
					if(oleRdr != null && oleRdr.IsClosed == false)
						oleRdr.Close();

					return null;
				}
				else
				return oleRdr;
			}
			else
				return null;
		}
		
		/// <summary>
		/// Adapter over every bank row, with an unopened connection, for the caller to fill.
		/// </summary>
		public static OleDbDataAdapter SelectBanks(string sdbConnect)
		{
			OleDbConnection connect = new OleDbConnection(sdbConnect);
			OleDbCommand cmd = new OleDbCommand(Resource.SelectBanksAll, connect);

			cmd.CommandType = CommandType.StoredProcedure;

			return new OleDbDataAdapter(cmd);
		}


		/// <summary>
		/// Adapter for bank rows filtered by contact code, with the code sent under the
		/// contact-code parameter.
		/// </summary>
		public static OleDbDataAdapter SelectBanks(string sdbConnect, string sContCode)
		{
			OleDbConnection connect = new OleDbConnection(sdbConnect);
			OleDbCommand cmd = new OleDbCommand(Resource.SelectBankByContactCode, connect);

			cmd.CommandType = CommandType.StoredProcedure;
			cmd.Parameters.Add(Resource.paramContactCode, sContCode);

			return new OleDbDataAdapter(cmd);
		}


		/// <summary>
		/// Runs the same procedure as SelectBank but returns an adapter. The contact ID is sent
		/// here as an int, whereas SelectBank sends it as a string.
		/// </summary>
		public static OleDbDataAdapter SelectBanksByID(string sdbConnect, int nContactID)
		{
			OleDbConnection connect = new OleDbConnection(sdbConnect);
			OleDbCommand cmd = new OleDbCommand(Resource.SelectBankByID, connect);

			cmd.CommandType = CommandType.StoredProcedure;
			cmd.Parameters.Add(Resource.paramContactID, nContactID);

			return new OleDbDataAdapter(cmd);
		}

		
		/// <summary>
		/// Passes null for both the connection and the transaction, which sends the command down
		/// the connection-string path.
		/// </summary>
		public static OleDbDataReader SelectBank(string sdbConnect, int nContactID)
		{
			return SelectBank(sdbConnect, null, null, nContactID);
		}


		/// <summary>
		/// Runs on the given connection and transaction when a connection is supplied, and through
		/// the connection string otherwise. It tests FieldCount rather than HasRows, so a result
		/// with columns but no rows still comes back as an open reader. Null is returned only when
		/// there is no reader or no columns.
		/// </summary>
		public static OleDbDataReader SelectBank(string sdbConnect, OleDbConnection oleConnection, 
			OleDbTransaction oleTransaction, int nContactID)
		{
			OleDbDataReader oleRdr;
			OleDbCommand oleCommand = new OleDbCommand();
			oleCommand.CommandType = CommandType.StoredProcedure;

			oleCommand.CommandText = Resource.SelectBankByID;
			// The contact ID is sent as its decimal string, and the provider converts it to the
			// procedure's parameter type.
			oleCommand.Parameters.Add(Resource.paramContactID, nContactID.ToString());
			oleCommand.Connection = oleConnection;
			oleCommand.Transaction = oleTransaction;

			if(oleCommand.Connection != null)
				oleRdr = dataLayer.ExecuteOLEReader(oleCommand);
			else 
				oleRdr = dataLayer.ExecuteOLEReader(sdbConnect, oleCommand);

			if(oleRdr != null)
			{
				if(oleRdr.FieldCount <= 0)
				{	
					if(oleRdr != null && oleRdr.IsClosed == false)
						oleRdr.Close();

					return null;
				}
				else
					return oleRdr;
			}
			else
				return null;
		}
		
		
		/// <summary>
		/// Adapter over every bank account, with an unopened connection, for the caller to fill.
		/// </summary>
		public static OleDbDataAdapter SelectBankAccounts(string sdbConnect)
		{
			OleDbConnection connect = new OleDbConnection(sdbConnect);
			OleDbCommand cmd = new OleDbCommand(Resource.SelectBankAccountsAll, connect);

			cmd.CommandType = CommandType.StoredProcedure;

			return new OleDbDataAdapter(cmd);
		}


		/// <summary>
		/// Adapter for bank accounts belonging to one contact.
		/// </summary>
		public static OleDbDataAdapter SelectBankAccounts(string sdbConnect, int nContactID)
		{
			OleDbConnection connect = new OleDbConnection(sdbConnect);
			OleDbCommand cmd = new OleDbCommand(Resource.SelectBankAccountByContact, connect);
			cmd.Parameters.Add(Resource.paramContactID, nContactID);
			cmd.CommandType = CommandType.StoredProcedure;

			return new OleDbDataAdapter(cmd);
		}


		/// <summary>
		/// Adapter for bank accounts under one nominal ID. It uses the same procedure that
		/// SelectBankAccount runs as a reader.
		/// </summary>
		public static OleDbDataAdapter SelectBankAccounts(string sdbConnect, int nNominalID, bool nomID)
		{
			OleDbConnection connect = new OleDbConnection(sdbConnect);
			OleDbCommand cmd = new OleDbCommand(Resource.SelectBankAccountByNominal, connect);
			cmd.Parameters.Add(Resource.paramNominalID, nNominalID);
			cmd.CommandType = CommandType.StoredProcedure;

			return new OleDbDataAdapter(cmd);
		}


		/// <summary>
		/// Filters by both IDs, added contact first and nominal second, which is the positional
		/// order the procedure receives.
		/// </summary>
		public static OleDbDataAdapter SelectBankAccounts(string sdbConnect, int nContactID, int nNominalID)
		{
			OleDbConnection connect = new OleDbConnection(sdbConnect);
			OleDbCommand cmd = new OleDbCommand(Resource.SelectBankAccountByContactAndNominal, connect);
			cmd.Parameters.Add(Resource.paramContactID, nContactID);
			cmd.Parameters.Add(Resource.paramNominalID, nNominalID);

			cmd.CommandType = CommandType.StoredProcedure;

			return new OleDbDataAdapter(cmd);
		}


		/// <summary>
		/// Delegates with null connection and transaction, so the connection string is used.
		/// </summary>
		public static OleDbDataReader SelectBankAccount(string sdbConnect, int nNominalID)
		{
			return SelectBankAccount(sdbConnect, null, null, nNominalID);
		}


		/// <summary>
		/// Returns whatever dataLayer gives back, with no HasRows or FieldCount check. The result
		/// may be null or an empty open reader, so the caller must test for null and close the
		/// reader.
		/// </summary>
		public static OleDbDataReader SelectBankAccount(string sdbConnect, OleDbConnection oleConnection, 
			OleDbTransaction oleTransaction, int nNominalID)
		{
			OleDbDataReader oleRdr;
			OleDbCommand oleCommand = new OleDbCommand();

			oleCommand.CommandText = Resource.SelectBankAccountByNominal;
			oleCommand.CommandType = CommandType.StoredProcedure;
			oleCommand.Connection = oleConnection;
			oleCommand.Transaction = oleTransaction;
			oleCommand.Parameters.Add(Resource.paramNominalID, nNominalID.ToString());

			if (oleCommand.Connection != null)
				oleRdr = dataLayer.ExecuteOLEReader(oleCommand);
			else 
				oleRdr = dataLayer.ExecuteOLEReader(sdbConnect, oleCommand);

			return oleRdr;
		}

		
		/// <summary>
		/// Reader-or-null lookup of one address, with the ID sent as a string. The caller closes a
		/// non-null reader.
		/// </summary>
		public static OleDbDataReader SelectAddress(string sdbConnect, int nAddressID)
		{
			OleDbDataReader oleRdr;
			OleDbCommand oleCommand = new OleDbCommand();
			oleCommand.CommandType = CommandType.StoredProcedure;

			oleCommand.CommandText = Resource.SelectAddress;
			oleCommand.Parameters.Add(Resource.paramAddressID, nAddressID.ToString());

			oleRdr = dataLayer.ExecuteOLEReader(sdbConnect, oleCommand);
			if(oleRdr != null)
			{
				if(!oleRdr.HasRows)
				{	
					if(oleRdr != null && oleRdr.IsClosed == false)
						oleRdr.Close();

					return null;
				}
				else
					return oleRdr;
			}
			else
				return null;
		}

		
		/// <summary>
		/// Adapter for all addresses of one contact, with an unopened connection.
		/// </summary>
		public static OleDbDataAdapter SelectAddresses(string sdbConnect, int nContactID)
		{
			OleDbConnection connect = new OleDbConnection(sdbConnect);
			OleDbCommand cmd = new OleDbCommand(Resource.SelectContactAddresses, connect);

			cmd.CommandType = CommandType.StoredProcedure;
			cmd.Parameters.Add(Resource.paramContactID, nContactID);
			return new OleDbDataAdapter(cmd);
		}

		/// <summary>
		/// Adapter over every customer row, filled later by the caller.
		/// </summary>
		public static OleDbDataAdapter SelectCustomers(string sdbConnect)
		{
			OleDbConnection connect = new OleDbConnection(sdbConnect);
			OleDbCommand cmd = new OleDbCommand(Resource.SelectCustomersAll, connect);

			cmd.CommandType = CommandType.StoredProcedure;

			return new OleDbDataAdapter(cmd);
		}


		/// <summary>
		/// Adapter for one customer by contact ID. It uses the same procedure as the reader
		/// overloads below.
		/// </summary>
		public static OleDbDataAdapter SelectCustomersByID(string sdbConnect, int nContactID)
		{
			OleDbConnection connect = new OleDbConnection(sdbConnect);
			OleDbCommand cmd = new OleDbCommand(Resource.SelectCustomerByID, connect);

			cmd.CommandType = CommandType.StoredProcedure;
			cmd.Parameters.Add(Resource.paramContactID, nContactID);

			return new OleDbDataAdapter(cmd);
		}


		/// <summary>
		/// Delegates with null connection and transaction, so the connection string is used.
		/// </summary>
		public static OleDbDataReader SelectCustomers(string sdbConnect, int nContactID)
		{
			return SelectCustomers(sdbConnect, null, null, nContactID);
		}

		/// <summary>
		/// Same connection-or-string choice and FieldCount test as SelectBank. A result with
		/// columns but no rows is returned open, not as null. Here the contact ID is sent as an
		/// int.
		/// </summary>
		public static OleDbDataReader SelectCustomers(string sdbConnect, OleDbConnection oleConnection, 
			OleDbTransaction oleTransaction, int nContactID)
		{
			OleDbDataReader oleRdr;
			OleDbCommand oleCommand = new OleDbCommand();
			oleCommand.CommandType = CommandType.StoredProcedure;

			oleCommand.CommandText = Resource.SelectCustomerByID;
			oleCommand.Parameters.Add(Resource.paramContactID, nContactID);
			oleCommand.Transaction = oleTransaction;
			oleCommand.Connection = oleConnection;

			if(oleConnection != null)
				oleRdr = dataLayer.ExecuteOLEReader(oleCommand);
			else 
				oleRdr = dataLayer.ExecuteOLEReader(sdbConnect, oleCommand);

			if(oleRdr != null)
			{
				if(oleRdr.FieldCount <= 0)
				{	
					if(oleRdr != null && oleRdr.IsClosed == false)
						oleRdr.Close();

					return null;
				}
				else
					return oleRdr;
			}
			else
				return null;
		}


		/// <summary>
		/// Adapter for customers filtered by contact code.
		/// </summary>
		public static OleDbDataAdapter SelectCustomers(string sdbConnect, string sContactCode)
		{
			OleDbConnection connect = new OleDbConnection(sdbConnect);
			OleDbCommand cmd = new OleDbCommand(Resource.SelectCustomerByContactCode, connect);

			cmd.CommandType = CommandType.StoredProcedure;
			cmd.Parameters.Add(Resource.paramContactCode, sContactCode);

			return new OleDbDataAdapter(cmd);
		}

		
		/// <summary>
		/// Adapter over every supplier row, with an unopened connection.
		/// </summary>
		public static OleDbDataAdapter SelectSupplier(string sdbConnect)
		{
			OleDbConnection connect = new OleDbConnection(sdbConnect);
			OleDbCommand cmd = new OleDbCommand(Resource.SelectSuppliersAll, connect);

			cmd.CommandType = CommandType.StoredProcedure;

			return new OleDbDataAdapter(cmd);
		}


		/// <summary>
		/// Adapter for suppliers filtered by contact code.
		/// </summary>
		public static OleDbDataAdapter SelectSupplier(string sdbConnect, string sContCode)
		{
			OleDbConnection connect = new OleDbConnection(sdbConnect);
			OleDbCommand cmd = new OleDbCommand(Resource.SelectSupplierByContactCode, connect);

			cmd.CommandType = CommandType.StoredProcedure;
			cmd.Parameters.Add(Resource.paramContactCode, sContCode);

			return new OleDbDataAdapter(cmd);
		}


		/// <summary>
		/// Adapter for one supplier by contact ID; the reader overloads below use the same
		/// procedure.
		/// </summary>
		public static OleDbDataAdapter SelectSupplierByID(string sdbConnect, int nContactID)
		{
			OleDbConnection connect = new OleDbConnection(sdbConnect);
			OleDbCommand cmd = new OleDbCommand(Resource.SelectSupplierByID, connect);

			cmd.CommandType = CommandType.StoredProcedure;
			cmd.Parameters.Add(Resource.paramContactID, nContactID);

			return new OleDbDataAdapter(cmd);
		}


		/// <summary>
		/// Delegates with null connection and transaction, so the connection string is used.
		/// </summary>
		public static OleDbDataReader SelectSupplier(string sdbConnect, int nContactID)
		{
			return SelectSupplier(sdbConnect, null, null, nContactID);
		}


		/// <summary>
		/// Mirrors SelectBank. It runs on the passed connection if there is one, sends the ID as a
		/// string, and returns null only when there is no reader or no columns.
		/// </summary>
		public static OleDbDataReader SelectSupplier(string sdbConnect, OleDbConnection oleConnection, 
			OleDbTransaction oleTransaction, int nContactID)
		{
			OleDbDataReader oleRdr;
			OleDbCommand oleCommand = new OleDbCommand();
			oleCommand.CommandType = CommandType.StoredProcedure;

			oleCommand.CommandText = Resource.SelectSupplierByID;
			oleCommand.Connection = oleConnection;
			oleCommand.Transaction = oleTransaction;
			oleCommand.Parameters.Add(Resource.paramContactID, nContactID.ToString());

			if(oleCommand.Connection != null)
				oleRdr = dataLayer.ExecuteOLEReader(oleCommand);
			else
				oleRdr = dataLayer.ExecuteOLEReader(sdbConnect, oleCommand);

			if(oleRdr != null)
			{
				if(oleRdr.FieldCount <= 0)
				{	
					if(oleRdr != null && oleRdr.IsClosed == false)
						oleRdr.Close();

					return null;
				}
				else
					return oleRdr;
			}
			else
				return null;
		}

		/// <summary>
		/// Unlike the other list methods, this one runs the query itself. Fill opens the closed
		/// connection, loads every row into a new table named AgedContacts, and closes the
		/// connection again, so the caller receives data rather than an adapter.
		/// </summary>
		public static DataTable SelectAgedContacts(string connectionString)
		{
			OleDbConnection connect = new OleDbConnection(connectionString);
			OleDbCommand cmd = new OleDbCommand(Resource.SelectAgedContacts, connect);

			cmd.CommandType = CommandType.StoredProcedure;

			OleDbDataAdapter da = new OleDbDataAdapter(cmd);

			DataTable dt = new DataTable("AgedContacts");
			da.Fill(dt);

			return dt;
		}

		/// <summary>
		/// The dates travel as strings formatted by the caller and the periods as ints, under
		/// literal parameter names. They are added in start date, end date, start period, end
		/// period order, matching positional binding.
		/// </summary>
		public static OleDbDataAdapter SelectTurnover(string sdbConnect, string sStartDate, string sEndDate, int nStartPeriod, 
			int nEndPeriod)
		{
			OleDbConnection connect = new OleDbConnection(sdbConnect);
			OleDbCommand cmd = new OleDbCommand(Resource.SelectTurnover, connect);

			cmd.CommandType = CommandType.StoredProcedure;

			cmd.Parameters.Add("pdtStartDate", sStartDate);
			cmd.Parameters.Add("pdtEndDate", sEndDate);
			cmd.Parameters.Add("pnStartPeriod", nStartPeriod);
			cmd.Parameters.Add("pnEndPeriod", nEndPeriod);

			return new OleDbDataAdapter(cmd);
		}

		#endregion

		#region Narrative

		/// <summary>
		/// Inserts a note for a contact through the connection string and returns -1. The date
		/// stamp is today's local date in long date form with no time part, whereas the
		/// account-note methods send the full DateTime. narrTitle and narrBody must not be null,
		/// because calling ToString on a null reference throws.
		/// </summary>
		public static int SaveNote(string connectString, int ContactID, string narrTitle, string narrBody)
		{
			OleDbDataReader oleRdr;
			OleDbCommand oleCommand = new OleDbCommand();
			oleCommand.CommandType = CommandType.StoredProcedure;

			
			oleCommand.Parameters.Add(Resource.paramContactID, ContactID);
			oleCommand.Parameters.Add(cNarrative.paramTitle, narrTitle.ToString());
			oleCommand.Parameters.Add(cNarrative.paramNarrative, narrBody.ToString());
			oleCommand.Parameters.Add(cNarrative.paramDateStamp, DateTime.Now.ToLongDateString());
			oleCommand.CommandText = Resource.InsertNarrative;

			oleRdr = dataLayer.ExecuteOLEReader(connectString, oleCommand);
			if(oleRdr != null && oleRdr.IsClosed == false)
				oleRdr.Close();

			return -1;
		}

        /// <summary>
        /// Transactional form of SaveNote. It uses the same four parameters in the same order and
        /// the same date-only stamp, and runs on the caller's connection and transaction.
        /// </summary>
        public static int SaveNote( OleDbConnection oleConnection, OleDbTransaction oleTransaction, int ContactID, string narrTitle, string narrBody )
        {
            OleDbDataReader oleRdr;
            OleDbCommand oleCommand = new OleDbCommand( );
            oleCommand.Connection = oleConnection;
            oleCommand.Transaction = oleTransaction;
            oleCommand.CommandType = CommandType.StoredProcedure;

            oleCommand.Parameters.Add( Resource.paramContactID, ContactID );
            oleCommand.Parameters.Add( cNarrative.paramTitle, narrTitle.ToString( ) );
            oleCommand.Parameters.Add( cNarrative.paramNarrative, narrBody.ToString( ) );
            oleCommand.Parameters.Add( cNarrative.paramDateStamp, DateTime.Now.ToLongDateString( ) );
            oleCommand.CommandText = Resource.InsertNarrative;

            oleRdr = dataLayer.ExecuteOLEReader( oleCommand );
            if ( oleRdr != null && oleRdr.IsClosed == false )
                oleRdr.Close( );

            return -1;
        }

        #endregion

        #region Bank Account

        /// <summary>
        /// Transactional form of SaveBankAccount. It applies the same truncation, the same
        /// positional order for insert and update, and returns nContactID, but runs on the caller's
        /// connection and transaction.
        /// </summary>
        public static int SaveBankAccount(OleDbConnection oleConnection, OleDbTransaction oleTransaction, string sdbConnect, 
			bool newBank, int nContactID, int nNominalID, string sSortCode,
			string sAccNo, int nAccType, double dCurBal, double dRecBal, string sRollNo, int iOldNominalID, 
			bool bTransactionsPosted, DateTime pdtLastChange)
		{
			OleDbDataReader oleRdr;
			OleDbCommand oleCommand = new OleDbCommand();
			oleCommand.Connection = oleConnection;
			oleCommand.Transaction = oleTransaction;

			oleCommand.CommandType = CommandType.StoredProcedure;

			if (sSortCode.Length > 8) sSortCode = sSortCode.Substring(0, 8);
			if (sAccNo.Length > 10) sAccNo = sAccNo.Substring(0,10);
			if (sRollNo.Length > 18) sRollNo = sRollNo.Substring(0,18);

			if (newBank)
			{
				oleCommand.CommandText = Resource.InsertBankAccount;
				oleCommand.Parameters.Add("pnNominalID", nNominalID);
				oleCommand.Parameters.Add(Resource.paramContactID, nContactID);
			}
			else
			{
				oleCommand.CommandText = Resource.UpdateBankAccount;
				oleCommand.Parameters.Add("pnNominalID", nNominalID);
			}
			
			oleCommand.Parameters.Add(Resource.paramSortCode, sSortCode);
			oleCommand.Parameters.Add(Resource.paramAccountNumber, sAccNo);
			oleCommand.Parameters.Add(Resource.paramAccountType, nAccType);
			oleCommand.Parameters.Add(Resource.paramCurrentBalance, dCurBal);
			oleCommand.Parameters.Add(Resource.paramReconciledBalance, dRecBal);
			oleCommand.Parameters.Add(Resource.paramRollNo, sRollNo);
			oleCommand.Parameters.Add(Resource.paramTransactionsPosted, ParseBool(bTransactionsPosted));
			oleCommand.Parameters.Add(Resource.paramLastChange, pdtLastChange.ToLongDateString() + " " + pdtLastChange.ToLongTimeString());

			if (!newBank)
			{
				oleCommand.Parameters.Add(Resource.paramContactID, nContactID);
				oleCommand.Parameters.Add(Resource.paramOldNominalID, iOldNominalID);
			}

			oleRdr = dataLayer.ExecuteOLEReader(oleCommand);
			if (oleRdr != null && oleRdr.IsClosed == false)
				oleRdr.Close();

			return nContactID;
		}
		
		/// <summary>
		/// Inserts a note against a nominal account on the caller's connection and transaction, and
		/// returns -1. The nominal ID is sent as a string, and the stamp is DateTime.Now including
		/// the time of day.
		/// </summary>
		public static int SaveAccountNote(OleDbConnection oleConnection, OleDbTransaction oleTransaction, string connectString, int NominalID, string narrTitle, string narrBody)
		{
			OleDbDataReader oleRdr;
			OleDbCommand oleCommand = new OleDbCommand();
			oleCommand.Connection = oleConnection;
			oleCommand.Transaction = oleTransaction;
			oleCommand.CommandType = CommandType.StoredProcedure;
			
			oleCommand.Parameters.Add(Resource.paramNominalID, NominalID.ToString());
			oleCommand.Parameters.Add(cNarrative.paramTitle, narrTitle.ToString());
			oleCommand.Parameters.Add(cNarrative.paramNarrative, narrBody.ToString());
			oleCommand.Parameters.Add(cNarrative.paramDateStamp, DateTime.Now);
			oleCommand.CommandText = Resource.InsertAccountNarrative;

			oleRdr = dataLayer.ExecuteOLEReader(oleCommand);
			if(oleRdr != null && oleRdr.IsClosed == false)
				oleRdr.Close();

			return -1;
		}

		/// <summary>
		/// Reader-or-null lookup of a contact's notes; the contact ID is sent as a string, and the
		/// caller must close a non-null reader.
		/// </summary>
		public static OleDbDataReader SelectNarratives(string connectString, int ContactID)
		{
			OleDbDataReader oleRdr;
			OleDbCommand oleCommand = new OleDbCommand();
			oleCommand.CommandType = CommandType.StoredProcedure;

			oleCommand.CommandText = Resource.SelectNarrative;
			oleCommand.Parameters.Add(Resource.paramContactID, ContactID.ToString());

			oleRdr = dataLayer.ExecuteOLEReader(connectString, oleCommand);
			if(oleRdr != null)
			{
				if(!oleRdr.HasRows)
				{	
					if(oleRdr != null && oleRdr.IsClosed == false)
						oleRdr.Close();

					return null;
				}
				else
					return oleRdr;
			}
			else
				return null;
		}

		/// <summary>
		/// Connection-string form of the account-note insert. It uses the same parameter order, the
		/// same full DateTime stamp and the same -1 return.
		/// </summary>
		public static int SaveAccountNote(string connectString, int NominalID, string narrTitle, string narrBody)
		{
			OleDbDataReader oleRdr;
			OleDbCommand oleCommand = new OleDbCommand();
			oleCommand.CommandType = CommandType.StoredProcedure;
			
			oleCommand.Parameters.Add(Resource.paramNominalID, NominalID.ToString());
			oleCommand.Parameters.Add(cNarrative.paramTitle, narrTitle.ToString());
			oleCommand.Parameters.Add(cNarrative.paramNarrative, narrBody.ToString());
			oleCommand.Parameters.Add(cNarrative.paramDateStamp, DateTime.Now);
			oleCommand.CommandText = Resource.InsertAccountNarrative;

			oleRdr = dataLayer.ExecuteOLEReader(connectString, oleCommand);
			if(oleRdr != null && oleRdr.IsClosed == false)
				oleRdr.Close();

			return -1;
		}

		/// <summary>
		/// Tests HasRows in the opposite order to the other lookups but gives the same result: an
		/// open reader when there are rows, otherwise null after closing the reader.
		/// </summary>
		public static OleDbDataReader SelectAccountNarratives(string connectString, int NominalID)
		{
			OleDbDataReader oleRdr;
			OleDbCommand oleCommand = new OleDbCommand();
			oleCommand.CommandType = CommandType.StoredProcedure;

			oleCommand.CommandText = Resource.SelectAccountNarrative;
			oleCommand.Parameters.Add(Resource.paramNominalID, NominalID.ToString());

			oleRdr = dataLayer.ExecuteOLEReader(connectString, oleCommand);
			if(oleRdr != null)
			{
				if(oleRdr.HasRows)
					return oleRdr;
				else
				{	
					if(oleRdr != null && oleRdr.IsClosed == false)
						oleRdr.Close();

					return null;
				}
			}
			else
				return null;
		}
		#endregion

		#region delete functions

		/// <summary>
		/// Runs the delete procedure for one contact and returns -1. dataLayer.ReleaseConnections
		/// is called after the delete runs but before its reader is closed.
		/// </summary>
		public static int DeleteContact(string connectString, int ContactID)
		{
			OleDbDataReader oleRdr;
			OleDbCommand oleCommand = new OleDbCommand();
			oleCommand.CommandType = CommandType.StoredProcedure;

			oleCommand.Parameters.Add(Resource.paramContactID, ContactID);
			oleCommand.CommandText = Resource.DeleteContact;

			oleRdr = dataLayer.ExecuteOLEReader(connectString, oleCommand);

			// when using stored procedure, it's important to drop and re open 
			// the connection
			dataLayer.ReleaseConnections();

			if(oleRdr != null && oleRdr.IsClosed == false)
				oleRdr.Close();

			return -1;  
		}

        /// <summary>
        /// Runs the delete procedure for one address by ID and returns -1 after closing the
        /// returned reader.
        /// </summary>
        public static int DeleteAddress( string connectString, int AddressID )
        {
            OleDbDataReader oleRdr;
            OleDbCommand oleCommand = new OleDbCommand( );
            oleCommand.CommandType = CommandType.StoredProcedure;

            oleCommand.Parameters.Add( Resource.paramAddressID, AddressID );
            oleCommand.CommandText = Resource.DeleteAddress;

            oleRdr = dataLayer.ExecuteOLEReader( connectString, oleCommand );
            if ( oleRdr != null && oleRdr.IsClosed == false )
                oleRdr.Close( );

            return -1;
        }
		
		/// <summary>
		/// Takes the nominal ID, contact ID, sort code and account number from the bank-account
		/// object, in that order. oBankAccount and its NominalAccount must be non-null. The values
		/// are not truncated here, so they reach the procedure exactly as the object holds them.
		/// </summary>
		public static int DeleteAccount(string connectString, cBankAccount oBankAccount)
		{
			OleDbDataReader oleRdr;
			OleDbCommand oleCommand = new OleDbCommand();
			oleCommand.CommandType = CommandType.StoredProcedure;
			oleCommand.Parameters.Add(Resource.paramNominalID, oBankAccount.NominalAccount.AccountID);
			oleCommand.Parameters.Add(Resource.paramContactID, oBankAccount.ContactID);
			oleCommand.Parameters.Add(Resource.paramSortCode, oBankAccount.SortCode);
			oleCommand.Parameters.Add(Resource.paramAccountNumber, oBankAccount.AccountNumber);
			oleCommand.CommandText = Resource.DeleteAccount;

			oleRdr = dataLayer.ExecuteOLEReader(connectString, oleCommand);
			if(oleRdr != null && oleRdr.IsClosed == false)
				oleRdr.Close();

			return -1;
		}
        #endregion



        /// <summary>
        /// Maps true to -1 and false to 0. These are the flag values the commands in this class
        /// send, and -1 is also the value the Deleted test in HasBankAcBeenPreviouslyDeleted
        /// matches.
        /// </summary>
        private static int ParseBool(bool bValue)
		{
			if(bValue)
				return -1;
			else
				return 0;
		}

        /// <summary>
        /// Adapter for bank-reconciliation remittances under one nominal ID, passed under the
        /// literal name pnNominalID. Nothing runs until the caller fills the adapter.
        /// </summary>
        public static OleDbDataAdapter SelectBankRecRemittances( string sdbConnect, int nNominalID )
        {
            OleDbConnection connect = new OleDbConnection( sdbConnect );
            OleDbCommand cmd = new OleDbCommand( Resource.SelectBankRecRemittances, connect );

            cmd.CommandType = CommandType.StoredProcedure;

            cmd.Parameters.Add( "pnNominalID", nNominalID);

            return new OleDbDataAdapter( cmd );
        }
	}
}
