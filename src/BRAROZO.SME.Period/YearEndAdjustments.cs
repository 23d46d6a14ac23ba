using System;
using System.Collections;
using System.Data;
using System.Data.OleDb;
using BRAROZO.Core.DataAccess;

namespace BRAROZO.SME.Period
{
	/// <summary>
	/// A collection of YearEndAdjustment objects
	/// </summary>
	public class YearEndAdjustments
	{
		private string m_ConnectionString;
		private ArrayList m_AdjustmentList = new ArrayList();

		/// <summary>
		/// Creates an instance of the YearEndAdjustments object
		/// </summary>
		/// <param name="ConnectionString"></param>
		public YearEndAdjustments(string ConnectionString)
		{
			m_ConnectionString = ConnectionString;
		}

		/// <summary>
		/// Deletes all year end adjustments from the data source
		/// </summary>
		public void DeleteYearEndAdjustments()
		{
			// Clears every stored adjustment for every year, not just the list held by this
			// object.
			dataLayer.ExecuteOLEReader(m_ConnectionString, "DELETE * FROM tblYEAdjustments", CommandType.Text);
		}

		/// <summary>
		/// Populates the AdjustmentList from the data source
		/// </summary>
		public void Populate()
		{
			// Adds to the existing AdjustmentList without clearing it, so calling Populate twice
			// duplicates the entries.
			YearEndAdjustment objAdjustment;

			OleDbCommand objOleDbCommand = new OleDbCommand("qrySelectYearEndAdjustments");

			objOleDbCommand.CommandType = CommandType.StoredProcedure;
			OleDbDataReader objReader = dataLayer.ExecuteOLEReader(m_ConnectionString, objOleDbCommand);

			// A null reader is treated as no rows, so the list is left unchanged.
			if (objReader != null)
			{
				while(objReader.Read())
				{
					objAdjustment = new YearEndAdjustment();
					// Values are parsed from their string form, so a null column becomes an empty
					// string and makes the parse throw a FormatException.
					objAdjustment.YearID = int.Parse(objReader["YearID"].ToString());
					objAdjustment.GroupID = int.Parse(objReader["GroupID"].ToString());
					objAdjustment.NominalID = int.Parse(objReader["NominalID"].ToString());
					objAdjustment.Amount = double.Parse(objReader["Amount"].ToString());

					AdjustmentList.Add(objAdjustment);
				}
				objReader.Close();
			}
		}
	
		/// <summary>
		/// Saves all of the items within the AdjustmentList
		/// </summary>
		public void Save()
		{
			cPeriod objAPeriod = new cPeriod(m_ConnectionString);

			// Every adjustment is stamped with the year of the year end period, replacing any
			// YearID it already had.
			int intAPeriodID = objAPeriod.GetYearEndPeriodID();
			objAPeriod.GetPeriod(intAPeriodID);

			// Each item is inserted as a new row; nothing existing is deleted first, so saving
			// twice stores duplicates unless DeleteYearEndAdjustments runs before.
			foreach(YearEndAdjustment objAdjustment in AdjustmentList)
			{
				objAdjustment.YearID = objAPeriod.PeriodYearID;
				objAdjustment.Save(m_ConnectionString);
			}
		}		

		/// <summary>
		/// Gets or sets the List of YearEndAdjustment objects
		/// </summary>
		public ArrayList AdjustmentList
		{
			get { return m_AdjustmentList; }
			// Replaces the list as a whole; the caller's list is then shared with this object
			// rather than copied.
			set { m_AdjustmentList = value; }
		}

		/// <summary>
		/// Add one YearEndAdjustment object to the YearEndAdjustments.AdjustmentList
		/// </summary>
		/// <param name="Item">YearEndAdjustment object</param>
		public void Add(YearEndAdjustment Item)
		{
			AdjustmentList.Add(Item);
		}
		
		/// <summary>
		/// Remove one YearEndAdjustment object from the YearEndAdjustments.AdjustmentList
		/// </summary>
		/// <param name="Index">Index</param>
		public void Remove(int Index)
		{
			AdjustmentList.RemoveAt(Index);
		}
	}

	/// <summary>
	/// Represents how one nominal account within a group should be adjusted during the year end process 
	/// </summary>
	public class YearEndAdjustment
	{
		private int m_GroupID=0;
		/// <summary>
		/// YearID defaults to 1 while the other fields default to zero; the collection Save
		/// overwrites it anyway.
		/// </summary>
		private int m_YearID=1;
		private int m_NominalID=0;
		private double m_Amount=0.0;

		/// <summary>
		/// Creates an instance of the YearEndAdjustment object
		/// </summary>
		public YearEndAdjustment()
		{
		}

		/// <summary>
		/// The YearID which represents which financial year the year end adjustment is applied to
		/// </summary>
		public int YearID
		{
			get { return m_YearID; }
			set { m_YearID = value; }
		}

		/// <summary>
		/// The group ID for which the year end adjustment should be applied
		/// </summary>
		public int GroupID
		{
			get { return m_GroupID; }
			set { m_GroupID = value; }
		}

		/// <summary>
		/// The nominal ID for which the year end adjustment should be applied
		/// </summary>
		public int NominalID
		{
			get { return m_NominalID; }
			set { m_NominalID = value; }
		}

		/// <summary>
		/// Amount that the balance of the account specified within the NominalID property should be adjusted by
		/// </summary>
		public double Amount
		{
			get { return m_Amount; }
			set { m_Amount = value; }
		}

		/// <summary>
		/// Save this current YearEndAdjustment object to the data source
		/// </summary>
		/// <param name="ConnectionString">Connection string</param>
		public void Save(string ConnectionString)
		{
			// OLE DB parameters are bound by position, not by name, so the Add calls below must
			// stay in the same order as the VALUES list.
			string strQuery = "INSERT INTO tblYEAdjustments (YearID, GroupID, NominalID, Amount) VALUES (pYearID, pGroupID, pNominalID, pAmount)";

			OleDbCommand objOleDbCommand = new OleDbCommand(strQuery);
			objOleDbCommand.CommandType = CommandType.Text;
			try
			{
				objOleDbCommand.Parameters.Add("pYearID", YearID); 
				objOleDbCommand.Parameters.Add("pGroupID", GroupID); 
				objOleDbCommand.Parameters.Add("pNominalID", NominalID); 
				objOleDbCommand.Parameters.Add("pAmount", Amount); 

				// Any exception while inserting is swallowed, so a failed insert leaves no trace
				// for the caller.
				dataLayer.ExecuteOLEReader(ConnectionString, objOleDbCommand);
			}
			catch
			{
			}
		}
	}
}
