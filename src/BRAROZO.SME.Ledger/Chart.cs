/*
 * Copies a nominal chart and its rates from the import tables NominalChart and NominalRates into
 * tblNominalList and refNomRates, then drops the import tables. ImportChart has to run before
 * ImportRates, because the rates query finds each rate's NominalID by joining NominalRates.Code to
 * tblNominalList.AnalysisCode1. DropTempTables comes last. Each method that runs SQL writes any
 * failure's message to the console and returns normally, so a caller cannot tell whether a step
 * worked.
 */
using System;
using System.Data.OleDb;
using System.Resources;
using BRAROZO.Core.DataAccess;
using ClassResources = BRAROZO.SME.Ledger.Resource;

namespace BRAROZO.SME.Ledger
{
	public class Chart
	{
		public Chart(){
		}

		public static void ImportRates(string connectString){
			// The two constants join into one INSERT ... SELECT statement, so the rows are copied
			// inside the database in a single command.
			OleDbCommand objCommand = new OleDbCommand(_migrateRates + _selectRates);
			try 
			{
				dataLayer.ExecuteOLEReader(connectString, objCommand);
			}
			catch(Exception ex)
			{
				Console.WriteLine(ex.Message);
			}
		}

		public static void ImportChart(string connectString){
			OleDbCommand objCommand = new OleDbCommand(_migrateCodes + _selectCodes);
			try 
			{
				dataLayer.ExecuteOLEReader(connectString, objCommand);
			}
			catch(Exception ex)
			{
				Console.WriteLine(ex.Message);
			}
		}

		public static void MigrateChart(string connectString){
		}

		public static void DropTempTables(string connectString){
			OleDbCommand objCommand = new OleDbCommand(_dropRates);
			try 
			{
				// If this first DROP fails, control jumps to the catch and the NominalChart drop
				// is never attempted.
				dataLayer.ExecuteOLEReader(connectString, objCommand);
				objCommand = null;
				objCommand = new OleDbCommand(_dropChart);
				dataLayer.ExecuteOLEReader(connectString, objCommand);
			}
			catch(Exception ex)
			{
				Console.WriteLine(ex.Message);
			}
		}

		#region "SQL Constants"
		private const String _migrateRates = "INSERT INTO refNomRates (NominalID, Rate, RateDescription)";
		private const String _migrateCodes = "INSERT INTO tblNominalList (AnalysisCode1, Description, InUse, [Group], SubGroup, Internal, NominalSet, DefaultVATCode, ControlAccount, Assigned)";
		private const String _selectRates = "SELECT tblNominalList.NominalID, Percent, RateDescription FROM tblNominalList, [NominalRates] WHERE tblNominalList.AnalysisCode1=[NominalRates].Code";
		/// <summary>
		/// Columns match by position with the INSERT list in _migrateCodes, so each imported code
		/// gets InUse -1, Internal 0 and Assigned 0.
		/// </summary>
		private const String _selectCodes = "SELECT Code, [Desc], -1, [Group], SubGroup, 0, [Nominal Set], DefaultVatCode, [Control Account], 0 FROM [NominalChart]";
		private const String _dropRates = "DROP TABLE [NominalRates]";
		private const String _dropChart = "DROP TABLE [NominalChart]";
		#endregion
	}
}
