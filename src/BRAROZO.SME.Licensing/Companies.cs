/*
 * Holds Company records read through QueryLibLicenses with ConnectionString, which must be set
 * before either Populate overload runs. Each overload reads rows, copies the columns named by
 * Resource into a new Company, adds it, and appends its CompanyStamp to a running string. After
 * the reader closes, that string is SHA-1 hashed into GuidHash, so the hash depends on both the
 * stamps and their row order. Only the licence overload clears old entries and checks each
 * company's files.
 */
using System;

using System.Collections;

namespace BRAROZO.SME.Licensing
{
	public class Companies: System.Collections.CollectionBase
	{
		private string pConnectionString = "";
		public string ConnectionString {
			get { return pConnectionString; }
			set { pConnectionString = value; }
		}

		/// <summary>
		/// Populate(int) never reads this property, because its parameter of the same name hides it
		/// inside that method.
		/// </summary>
		private int pLicenceID = 0;
		public int LicenceID {
			get { return pLicenceID; }
			set { pLicenceID = value; }
		}

		/// <summary>
		/// Each Populate call that reaches its hash step overwrites this, and a zero licence ID
		/// leaves the old value.
		/// </summary>
		private string pGuidHash = "";
		public string GuidHash {
			get { return pGuidHash; }
			set { pGuidHash = value; }
		}

		public Companies this[int index]
		{
			get
			{
				return ((Companies)List[index]);
			}
			set
			{
				List[index] = value;
			}
		}

		public int Add(Company value)
		{
			return(List.Add(value));
		}

		public int IndexOf(Company value)
		{
			return(List.IndexOf(value));
		}

		public void Insert(int index, Company value)
		{
			List.Insert(index,value);
		}

		public void Remove(Company value)
		{
			List.Remove(value);
		}

		public bool Contains(Company value)
		{
			return(List.Contains(value));
		}

		/// <summary>
		/// Populates the company collection based on those currently attached to the parameter supplied
		/// </summary>
		/// <param name="LicenceID"></param>
		public void Populate(int LicenceID)
		{
			System.Data.OleDb.OleDbDataReader LibLicenceDataReader;
			Company thisCompany;

			System.Security.Cryptography.HashAlgorithm hashProvider =
				new System.Security.Cryptography.SHA1CryptoServiceProvider();
			System.Text.ASCIIEncoding encoder = new System.Text.ASCIIEncoding();

			// A zero licence ID means no licence, so the method returns without clearing the list
			// or touching GuidHash.
			if (LicenceID != 0)
			{
				string lHashCode="";

				// Clearing first leaves only this licence's companies, unlike the parameterless
				// overload.
				this.Clear();

				LibLicenceDataReader=QueryLibLicenses.SelectCompaniesByLicenceID(ConnectionString, LicenceID);

				if (LibLicenceDataReader != null)
				{
					while (LibLicenceDataReader.Read())
					{
						thisCompany=new Company();
						thisCompany.CompanyName		= LibLicenceDataReader[Resource.CompanyName].ToString();
						thisCompany.DataPath		= LibLicenceDataReader[Resource.DataPath].ToString();
						thisCompany.LastUsedStamp	= LibLicenceDataReader[Resource.LastUsedStamp].ToString();
						// Database nulls become empty strings through ToString, and
						// Convert.ToDateTime, ToInt32 and ToBoolean reject those with
						// FormatException, so these columns must hold values. ToBoolean accepts
						// only "True" or "False" text, in any letter case.
						thisCompany.CreationDate	= Convert.ToDateTime(LibLicenceDataReader[Resource.CreationDate].ToString());
						thisCompany.CompanyID		= Convert.ToInt32(LibLicenceDataReader[Resource.CompanyID].ToString());
						thisCompany.LastUsedDate	= Convert.ToDateTime(LibLicenceDataReader[Resource.LastUsedDate].ToString());
						thisCompany.Version			= LibLicenceDataReader[Resource.Version].ToString();
						thisCompany.BureauDB		= Convert.ToBoolean(LibLicenceDataReader[Resource.BureauDB].ToString());
						thisCompany.Deleted			= Convert.ToBoolean(LibLicenceDataReader[Resource.Deleted].ToString());
						thisCompany.TimesDeleted	= Convert.ToInt32(LibLicenceDataReader[Resource.TimesDeleted].ToString());
						thisCompany.TimesOpened		= Convert.ToInt32(LibLicenceDataReader[Resource.TimesOpened].ToString());
						thisCompany.UploadFolder	= LibLicenceDataReader[Resource.UploadFolder].ToString();
						thisCompany.CompanyStamp	= LibLicenceDataReader[Resource.CompanyStamp].ToString();
						thisCompany.LicenceID		= Convert.ToInt32(LibLicenceDataReader[Resource.LicenceID].ToString());

						// NotFound is the inverse of File.Exists, so a missing file and a path the
						// process cannot check both count as not found.
						if(System.IO.File.Exists(thisCompany.DataPath))
							thisCompany.NotFound=false;
						else
							thisCompany.NotFound=true;
		
						// GetDirectoryName strips the file name, so a DataPath of C:\Data\Acme.mdb
						// tests the folder C:\Data.
						string lTestFolder = System.IO.Path.GetDirectoryName(thisCompany.DataPath);

						thisCompany.AccessDenied = VirtualisationTests.TestVirtualisation(lTestFolder);

						this.Add(thisCompany);
	
						// Inserting at the current length appends, so stamps "A1" then "B2" give
						// "A1B2".
						lHashCode=lHashCode.Insert(lHashCode.Length,thisCompany.CompanyStamp);
					}
				}

				// The reader closes before hashing, and with no reader the loop is skipped and an
				// empty string is hashed.
				if(LibLicenceDataReader != null && !LibLicenceDataReader.IsClosed) LibLicenceDataReader.Close();
 
				System.Byte[] hashedDataBytes = encoder.GetBytes(lHashCode);
				System.Byte[] hashOut = hashProvider.ComputeHash(hashedDataBytes);

				// The 20-byte SHA-1 digest is turned back into text with ASCIIEncoding, one
				// character per byte, and that text becomes GuidHash.
				this.GuidHash = encoder.GetString(hashOut);
			}
				
		}

		/// <summary>
		/// Populates the company collection with all companies
		/// </summary>
		public void Populate()
		{
			System.Data.OleDb.OleDbDataReader LibCompanyDataReader;
			Company thisCompany;

			System.Security.Cryptography.HashAlgorithm hashProvider =
				new System.Security.Cryptography.SHA1CryptoServiceProvider();
			System.Text.ASCIIEncoding encoder = new System.Text.ASCIIEncoding();

			string lHashCode="";

			// No Clear precedes this query, so companies already in the list stay and the new rows
			// are added after them.
			LibCompanyDataReader=QueryLibLicenses.SelectAllCompanies(ConnectionString);

			if (LibCompanyDataReader != null)
			{
				while (LibCompanyDataReader.Read())
				{
					thisCompany=new Company();
					thisCompany.CompanyName		= LibCompanyDataReader[Resource.CompanyName].ToString();
					thisCompany.DataPath		= LibCompanyDataReader[Resource.DataPath].ToString();
					thisCompany.LastUsedStamp	= LibCompanyDataReader[Resource.LastUsedStamp].ToString();
					thisCompany.CreationDate	= Convert.ToDateTime(LibCompanyDataReader[Resource.CreationDate].ToString());
					thisCompany.CompanyID		= Convert.ToInt32(LibCompanyDataReader[Resource.CompanyID].ToString());
					thisCompany.LastUsedDate	= Convert.ToDateTime(LibCompanyDataReader[Resource.LastUsedDate].ToString());
					thisCompany.Version			= LibCompanyDataReader[Resource.Version].ToString();
					thisCompany.BureauDB		= Convert.ToBoolean(LibCompanyDataReader[Resource.BureauDB].ToString());
					thisCompany.Deleted			= Convert.ToBoolean(LibCompanyDataReader[Resource.Deleted].ToString());
					thisCompany.TimesDeleted	= Convert.ToInt32(LibCompanyDataReader[Resource.TimesDeleted].ToString());
					thisCompany.TimesOpened		= Convert.ToInt32(LibCompanyDataReader[Resource.TimesOpened].ToString());
					thisCompany.UploadFolder	= LibCompanyDataReader[Resource.UploadFolder].ToString();
					thisCompany.CompanyStamp	= LibCompanyDataReader[Resource.CompanyStamp].ToString();
					thisCompany.LicenceID		= Convert.ToInt32(LibCompanyDataReader[Resource.LicenceID].ToString());

					// NotFound and AccessDenied are not set here, so these companies keep whatever
					// defaults Company gives them.
					this.Add(thisCompany);
	
					lHashCode=lHashCode.Insert(lHashCode.Length,thisCompany.CompanyStamp);
				}
			}

			if(LibCompanyDataReader != null && !LibCompanyDataReader.IsClosed) LibCompanyDataReader.Close();
 
			System.Byte[] hashedDataBytes = encoder.GetBytes(lHashCode);
			System.Byte[] hashOut = hashProvider.ComputeHash(hashedDataBytes);

			// GuidHash covers only the stamps read in this call, not companies that were already
			// in the list.
			this.GuidHash = encoder.GetString(hashOut);
				
		}
	}
}
