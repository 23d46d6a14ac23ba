/*
 * Holds one stock unit, an integer code and a unit name, and moves it to and from the database
 * through QueryLibCodes using its own connection string. Refresh loads the fields by code, Save
 * writes them, and Delete removes the row by code. BeginEdit copies the current values into a
 * snapshot, and CancelEdit restores from that snapshot, so CancelEdit needs an earlier BeginEdit.
 * Save and Refresh report errors through the inherited AddMessage instead of throwing.
 */
using System;
using System.Data.OleDb;

namespace BRAROZO.SME.Codes
{
	[TypedCollection(typeof(cStockUnit))]
	public class cStockUnit : cCode
	{
		int nCode = 0;
		string sUnit = "";
		string connectString = "";

		/// <summary>
		/// Snapshot made by BeginEdit and read by CancelEdit; it stays null until BeginEdit runs.
		/// </summary>
		cStockUnit oldCode = null;

		bool newCode = false;

		public cStockUnit()
		{
			IsNew = true;
		}

		public cStockUnit(string connectBroker)
		{
			connectString = connectBroker;
			IsNew = true;
		}

		public virtual event AfterCodeSaveEvent AfterSave;
		public virtual event BeforeCodeDeleteEvent BeforeDelete;

		/// <summary>
		/// A BeforeDelete handler can set this to true so that Delete skips the database call and
		/// returns 0; Delete never resets it.
		/// </summary>
		bool bCancelDelete;
		public bool CancelDelete 
		{
			get{ return bCancelDelete;}
			set{ bCancelDelete = value;}
		}

		public bool NewCode
		{
			get{ return newCode;}
			set{ newCode = value;}
		}

		public string ConnectionBroker
		{
			get{ return connectString;}
			set{ connectString = value;}
		}

		[TypedCollection(typeof(cStockUnit)),DisplayPropertyCollection(true)]
		public int Code
		{
			get{ return nCode;}
			set{ nCode = value;}
		}

		[DisplayPropertyCollection(true),TypedCollection(typeof(cStockUnit))]
		public string Unit
		{
			get{ return sUnit;}
			set{ sUnit = value;}
		}

		/// <summary>
		/// A failure is recorded through AddMessage and leaves IsNew and HasChanged as they were,
		/// without AfterSave, so the next Update saves the unit again. -1 is always returned.
		/// </summary>
		public virtual int Save()
		{
			try
			{
				// IsNew is passed together with the fields, so it must still be true for a unit
				// that has not been stored yet.
				QueryLibCodes.SaveStockUnit(connectString, IsNew, nCode, sUnit);
			}
			catch (Exception e)
			{
				// Source is replaced with a timestamp and the method name before the exception is
				// queued.
				e.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : " + "BRAROZO.SME.Codes.cStockUnit.Save()";
				AddMessage (e);
				return -1;
			}

			IsNew = false;
			HasChanged = false;

			if (AfterSave != null)
				AfterSave(this);

			return -1; 
		}

		/// <summary>
		/// IsNew is cleared only when a row matches nCode. With no row, or when the query throws,
		/// IsNew and the fields keep their previous values.
		/// </summary>
		public virtual int Refresh()
		{
			try
			{
				OleDbDataReader reader = QueryLibCodes.SelectStockUnits(connectString, nCode);

				if (reader != null && reader.Read())
				{
					// int.Parse throws on a non-numeric column value; the catch below queues that
					// error.
					Code = int.Parse(reader[Codes.Resource.Stock.UnitCode].ToString());
					Unit = reader[Resource.Stock.Unit].ToString();
			
					IsNew = false;
				}
				if (reader != null && !reader.IsClosed)
					reader.Close();
			}
			catch (Exception e)
			{
				e.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : " + "BRAROZO.SME.Codes.cStockUnit.Refresh()";
				AddMessage (e);
			}

			return -1;
		}

		public virtual int Delete()
		{
			if (BeforeDelete != null)
				BeforeDelete(this);

			if (!bCancelDelete)
			{
				// The result of DeleteStockUnit is passed back unchanged.
				return QueryLibCodes.DeleteStockUnit(connectString, Code);
			}
			return 0;
		}
		
		public override void EndEdit()
		{
			IsEditing = false;
			// Marking the unit changed makes cStockUnitList.Update pick it up for saving.
			HasChanged = true;
		}

		public override void CancelEdit()
		{
			Code = oldCode.Code;
			Unit = oldCode.Unit;

			IsEditing = false;
		}

		public override void BeginEdit()
		{
			// The snapshot is a separate instance, so later edits to this unit leave it unchanged.
			oldCode = new cStockUnit(connectString);
			oldCode.Code = Code;
			oldCode.Unit = Unit;
			IsEditing = true;
			HasChanged = true;
		}
	}
}
