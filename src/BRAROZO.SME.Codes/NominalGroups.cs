using System.Data.OleDb;

namespace BRAROZO.SME.Codes
{
	/// <summary>
	/// This class is used to build Nominal Groups along with their associated Subgroups
	/// Subgroups are classed together as groups in the nominal table. Nominal Accounts can then
	/// be built from these groups and subgroups.
	/// </summary>

	//*** CODES ***
	[TypedCollectionAttribute(typeof(cNominalGroups))]
	public class cNominalGroups : cCode
	{
		//*** PRIVATE MEMBERS ***
		private bool					newCode			= false;

		private string					sGroup			= "";
		private string					sDescription	= "";
		private string 					connectString	= "";

		//*** DEF CONSTRUCTOR ***
		public cNominalGroups()
		{
		}

		public cNominalGroups(string connectBroker )
		{
			connectString	= connectBroker;
			// Only the broker constructor marks the code as new. The parameterless one leaves
			// newCode false and the broker empty.
			newCode			= true;
		}

		//*** PUBLIC PROPERTIES ***
		public bool NewCode
		{
			get{ return newCode; }
			set{ newCode = value; }
		}

		public string ConnectionBroker
		{
			get { return connectString; }
			set	{ connectString = value; }
		}
		
		[TypedCollectionAttribute(typeof(cNominalGroups)), DisplayPropertyCollection(true)]
		public string Group 
		{
			get { return sGroup; }
			set	{ sGroup = value; }
		}
		
		[TypedCollectionAttribute(typeof(cNominalGroups)), DisplayPropertyCollection(true)]
		public string Description
		{
			get { return sDescription; }
			set	{ sDescription = value; }
		}
	}
  
  
	public class cNominalGroupsList : cSMEBindingList
	{
		//*** PRIVATE MEMBERS ***
		private cNominalGroups		currentInstance;
		private string				connectString	= "";
  
		//*** CONSTRUCTORS ***
		public cNominalGroupsList() : base(typeof(cNominalGroups))
		{}
		
		//*** CLASS METHODS ***
		public void Populate(string connectBroker)
		{
			// go off to the database and grab the matching records
			OleDbDataReader reader		= QueryLibCodes.SelectNominalGroups(connectBroker);
			cNominalGroups newCode		= new cNominalGroups(connectBroker);

			// The broker is stored before reading so that an Instance created later uses the same
			// connection.
			connectString				= connectBroker;
			// always clear the list before populating it
			Clear();

			if(reader != null)
			{
				// this is all the data retrievable, no need for a spcific record
				while(reader.Read())
				{
					// set up the new code
					newCode.Group			= reader[Resource.NominalGroup.Group].ToString();
					newCode.Description		= reader[Resource.NominalGroup.Description].ToString();

					// add the new code to the list
					Add(newCode);
					// A new object is created per row because Add keeps the reference.
					newCode					= new cNominalGroups(connectBroker);
				}
			}

			// close the reader
			if(reader != null && !reader.IsClosed)
				reader.Close();
		}
  
		public cNominalGroups Instance
		{
			get 
			{ 
				if(currentInstance == null)
					currentInstance		= new cNominalGroups(connectString);

				return currentInstance;
			}
			set
			{   currentInstance = value;  }
		}
	}


	//*** CODES ***
	[TypedCollectionAttribute(typeof(cNominalSubGroups))]
	public class cNominalSubGroups : cCode
	{
		//*** PRIVATE MEMBERS ***
		private bool					newCode			= false;

		private string					sGroup			= "";
		private string					sSubGroup		= "";
		private string					sDescription	= "";
		private string 					connectString	= "";

		//*** DEF CONSTRUCTOR ***
		public cNominalSubGroups()
		{
		}

		public cNominalSubGroups(string connectBroker )
		{
			connectString	= connectBroker;
			newCode			= true;
		}

		//*** PUBLIC PROPERTIES ***
		public bool NewCode
		{
			get{ return newCode; }
			set{ newCode = value; }
		}

		public string ConnectionBroker
		{
			get { return connectString; }
			set	{ connectString = value; }
		}
		
		[TypedCollectionAttribute(typeof(cNominalSubGroups)), DisplayPropertyCollection(true)]
		public string Group 
		{
			get { return sGroup; }
			set	{ sGroup = value; }
		}
		
		[TypedCollectionAttribute(typeof(cNominalSubGroups)), DisplayPropertyCollection(true)]
		public string SubGroup
		{
			get { return sSubGroup; }
			set	{ sSubGroup = value; }
		}
		
		[TypedCollectionAttribute(typeof(cNominalSubGroups)), DisplayPropertyCollection(true)]
		public string Description
		{
			get { return sDescription; }
			set	{ sDescription = value; }
		}

		public void Populate(string connectBroker, string sGroup, string sSubGroup)
		{
			// go off to the database and grab the matching records
			OleDbDataReader reader		= QueryLibCodes.SelectNominalSubGroup(connectBroker, sGroup, sSubGroup);
			cNominalSubGroups newCode	= new cNominalSubGroups(connectBroker);
			
			connectString				= connectBroker;
			// Group and SubGroup are set from the arguments whether or not a row is found. With no
			// row, Description keeps its previous value, and with several rows the last one wins.
			// Unlike the list Populate, nothing is cleared here.
			this.Group					= sGroup;
			this.SubGroup				= sSubGroup;

			if(reader != null)
			{
				// this is all the data retrievable, no need for a spcific record
				while(reader.Read())
				{
				this.Description		= reader[Resource.NominalSubGroup.Description].ToString();
				}
			}

			// close the reader
			if(reader != null && !reader.IsClosed)
				reader.Close();
		}

		/// <summary>
		/// Returns 0.0 when the reader is null or yields no row. With several rows, the last row's
		/// balance is returned and the rows are not summed. The query uses this object's
		/// ConnectionBroker, which the parameterless constructor leaves empty.
		/// </summary>
		public double GetBalance(string sGroup, string sSubGroup)
		{
			double balance	= 0.0;
			OleDbDataReader reader		= QueryLibCodes.SelectNominalSubGroupBalance(ConnectionBroker, sGroup, sSubGroup);
			cNominalSubGroups newCode	= new cNominalSubGroups(ConnectionBroker);
			
			if(reader != null)
			{
				// this is all the data retrievable, no need for a spcific record
				while(reader.Read())
				{
					// double.Parse throws FormatException if the balance column is DBNull.
					balance				= double.Parse(reader[Resource.NominalSubGroup.Balance].ToString());
				}
			}

			// close the reader
			if(reader != null && !reader.IsClosed)
				reader.Close();

			return balance;
		}
		/// <summary>
		/// This overload and the two-argument one use separate query overloads that take no draft,
		/// brought-forward or year-end options.
		/// </summary>
		public double GetBalance(string sGroup, string sSubGroup, int nPeriodYearID)
		{
			double balance = 0.0;
			OleDbDataReader reader		= QueryLibCodes.SelectNominalSubGroupBalance(ConnectionBroker, sGroup, sSubGroup, nPeriodYearID);
			cNominalSubGroups newCode	= new cNominalSubGroups(ConnectionBroker);
			
			if(reader != null)
			{
				// this is all the data retrievable, no need for a spcific record
				while(reader.Read())
				{
					balance				= double.Parse(reader[Resource.NominalSubGroup.Balance].ToString());
				}
			}

			// close the reader
			if(reader != null && !reader.IsClosed)
				reader.Close();

			return balance;
		}
		
		/// <summary>
		/// These overloads default IncBalFwd and IncYearEndJnls to true. For example,
		/// GetBalance("A", "B", 3, false) becomes GetBalance("A", "B", 3, -1, false, true, true).
		/// </summary>
		public double GetBalance(string sGroup, string sSubGroup, int nPeriodYearID, bool bUseDraftLedger)
		{
			return GetBalance(sGroup, sSubGroup, nPeriodYearID, bUseDraftLedger, true, true);
		}
		 
		public double GetBalance(string sGroup, string sSubGroup, int nPeriodYearID, int nPeriodID, bool bUseDraftLedger)
		{
			return GetBalance(sGroup, sSubGroup, nPeriodYearID, nPeriodID, bUseDraftLedger, true, true);
		}
		
		public double GetBalance(string sGroup, string sSubGroup, int nPeriodYearID, int nPeriodID, bool bUseDraftLedger, bool IncBalFwd)
		{
			return GetBalance(sGroup, sSubGroup, nPeriodYearID, nPeriodID, bUseDraftLedger, IncBalFwd, true);
		}
		public double GetBalance(string sGroup, string sSubGroup, int nPeriodYearID, bool bUseDraftLedger, bool IncBalFwd)
		{
			return GetBalance(sGroup, sSubGroup, nPeriodYearID, bUseDraftLedger, IncBalFwd, true);
		}
		public double GetBalance(string sGroup, string sSubGroup, int nPeriodYearID, bool bUseDraftLedger, bool IncBalFwd, bool IncYearEndJnls)
		{
			// A period of -1 asks for the whole period year.
			return GetBalance(sGroup, sSubGroup, nPeriodYearID, -1, bUseDraftLedger, IncBalFwd, IncYearEndJnls);
		}

		public double GetBalance(string sGroup, string sSubGroup, int nPeriodYearID, int nPeriodID, bool bUseDraftLedger, bool IncBalFwd, bool IncYearEndJnls)
		{
			double balance = 0.0;
			OleDbDataReader reader		= QueryLibCodes.SelectNominalSubGroupBalance(ConnectionBroker, sGroup, sSubGroup, nPeriodYearID, nPeriodID, bUseDraftLedger, IncBalFwd, IncYearEndJnls);
			cNominalSubGroups newCode	= new cNominalSubGroups(ConnectionBroker);
			
			if(reader != null)
			{
				// this is all the data retrievable, no need for a spcific record
				while(reader.Read())
				{
					balance				= double.Parse(reader[Resource.NominalSubGroup.Balance].ToString());
				}
			}

			// close the reader
			if(reader != null && !reader.IsClosed)
				reader.Close();

			return balance;
		}
	}
  
  
	public class cNominalSubGroupsList : cSMEBindingList
	{
		//*** PRIVATE MEMBERS ***
		private cNominalSubGroups	currentInstance;
		private string				connectString	= "";
  
		//*** CONSTRUCTORS ***
		public cNominalSubGroupsList() : base(typeof(cNominalSubGroups))
		{}

		//*** CLASS METHODS ***
		public void Populate(string connectBroker, string sGroup)
		{
			// go off to the database and grab the matching records
			OleDbDataReader reader		= QueryLibCodes.SelectNominalSubGroups(connectBroker, sGroup);
			cNominalSubGroups newCode	= new cNominalSubGroups(connectBroker);

			// The broker is stored before reading so that an Instance created later uses the same
			// connection.
			connectString				= connectBroker;
			// always clear the list before populating it
			Clear();

			if(reader != null)
			{
				// this is all the data retrievable, no need for a spcific record
				while(reader.Read())
				{
					// set up the new code
					newCode.Group			= sGroup;
					newCode.SubGroup		= reader[Resource.NominalSubGroup.SubGroup].ToString();
					newCode.Description		= reader[Resource.NominalSubGroup.Description].ToString();

					// add the new code to the list
					Add(newCode);
					// A new object is created per row because Add keeps the reference.
					newCode					= new cNominalSubGroups(connectBroker);
				}
			}

			// close the reader
			if(reader != null && !reader.IsClosed)
				reader.Close();
		}
  
		public cNominalSubGroups Instance
		{
			get 
			{ 
				// Created on first read with the broker from the last Populate, or an empty one if
				// Populate has not run.
				if(currentInstance == null)
					currentInstance		= new cNominalSubGroups(connectString);

				return currentInstance;
			}
			set
			{   currentInstance = value;  }
		}
	}
}
