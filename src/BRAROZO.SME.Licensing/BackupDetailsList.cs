namespace BRAROZO.SME.Licensing
{
	using System;
	using System.Collections;
	using System.Data.OleDb;

	/// <summary>
	/// Represents a collection of <see cref="BackupDetails"/> objects.
	/// </summary>
	public class BackupDetailsList : System.Collections.CollectionBase
	{	private string pConnectionString ="";
		public string ConnectionString
		{
			get {return pConnectionString;}
			set {pConnectionString=value;}
		}
		/// <summary>
		/// Initializes a new instance of <see cref="BackupDetailsList"/>.
		/// </summary>
		public BackupDetailsList()
		{
		}
	
		/// <summary>
		/// Gets or sets the element at the specified index.
		/// </summary>
		public BackupDetails this[int index]
		{
			get { return ((BackupDetails)(List[index])); }
			set { List[index] = value; }
		}
	
		/// <summary>
		/// Adds a <see cref="BackupDetails"/> with the specified value to the 
		/// <see cref="BackupDetailsList"/> .
		/// </summary>
		/// <param name="value">The <see cref="BackupDetails"/> to add.</param>
		/// <returns>The index at which the new element was inserted.</returns>
		public int Add(BackupDetails value)
		{
			return List.Add(value);
		}
	
		/// <summary>
		/// Determines the index of a specfic <see cref="BackupDetails"/> value in 
		/// the <see cref="BackupDetailsList"/> .
		/// </summary>
		/// <param name="value">The <see cref="BackupDetails"/> value to locate.</param>
		/// <returns>The zero-based index of value.</returns>
		public int IndexOf(BackupDetails value)
		{
			return List.IndexOf(value);
		}
	
		/// <summary>
		/// Insert a <see cref="BackupDetails"/> value at an index the specified
		/// <see cref="BackupDetailsList"/> .
		/// </summary>
		/// <param name="index">The zero-based index where value should be inserted.</param>
		/// <param name="value">The <see cref="BackupDetails"/> value insert.</param>
		public void Insert(int index, BackupDetails value)
		{
			List.Insert(index, value);
		}
	
		/// <summary>
		/// Removes a specific <see cref="BackupDetails"/> value from the 
		/// <see cref="BackupDetailsList"/> .
		/// </summary>
		/// <param name="value">The <see cref="BackupDetails"/> value to remove.</param>
		public void Remove(BackupDetails value)
		{
			List.Remove(value);
		}
	
		/// <summary>
		/// Determines if a specfic <see cref="BackupDetails"/> value is in 
		/// the <see cref="BackupDetailsList"/> .
		/// </summary>
		/// <param name="value">The <see cref="BackupDetails"/> value to check.</param>
		public bool Contains(BackupDetails value)
		{
			return List.Contains(value);
		}

		/// <summary>
		/// Appends rows to whatever the list already holds without clearing it, so calling this
		/// twice for one company gives duplicate entries. Uses the connection string passed in, not
		/// the ConnectionString property.
		/// </summary>
		public void Populate(string ConnectionString ,int CompanyID)
		{
			// A company ID of zero queries nothing and leaves the list unchanged.
			if (CompanyID !=0)
			{
				OleDbDataReader oDataReader= QueryLibLicenses.SelectBackupDetails(ConnectionString,CompanyID);
				if (oDataReader !=null)
				{
					BackupDetails oBackupDeyails= new BackupDetails();
					while (oDataReader.Read())
					{
						oBackupDeyails.CompanyName = oDataReader["CompanyName"].ToString();
						oBackupDeyails.FilePath = oDataReader["FilePath"].ToString();
						// A null column reads as an empty string here, which Convert.ToDateTime
						// and Convert.ToInt32 reject with a FormatException.
						oBackupDeyails.CreationDate = Convert.ToDateTime(oDataReader["CreationDate"].ToString());
						oBackupDeyails.CompanyID = Convert.ToInt32(oDataReader["CompanyID"].ToString());
						oBackupDeyails.Version = (oDataReader["Version"]).ToString() ;
						oBackupDeyails.BackupID =Convert.ToInt32(oDataReader["BackupID"].ToString());	
						// Version and DiskNumber stay as text; a null column becomes an empty
						// string.
						oBackupDeyails.DiskNumber=oDataReader["DiskNumber"].ToString();
						this.Add(oBackupDeyails);
						// Each row needs its own instance. Reusing one would leave every list
						// entry pointing at the last row read.
						oBackupDeyails = new BackupDetails();
					}
				}

				// The reader is closed only after every row has been read.
				if (oDataReader != null && !oDataReader.IsClosed)
					oDataReader.Close();
			}
		}
	}
}
