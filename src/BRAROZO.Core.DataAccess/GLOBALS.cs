using System;
using System.Reflection;

namespace BRAROZO.Core.DataAccess
{
	/// <summary>
	/// Summary description for GLOBALS.
	/// </summary>
	public class GLOBALS
	{
		/// <summary>
		/// Process-wide settings held as static fields; they start null or zero until the
		/// application assigns them.
		/// </summary>
		public static string DBFilePath;
		public static string DBFolderPath;
		public static string DataConnection;
		public static string CentralConnection;
		public static string UploadFolder;
		public static string CommonFolder;
		/// <summary>
		/// The current clients name
		/// </summary>
		public static string CompanyName;
		/// <summary>
		/// The current clients ID
		/// </summary>
		public static short CompanyId;
		/// <summary>
		/// The Current licence ID
		/// </summary>
		public static int LicenceId;
		/// <summary>
		/// Provider used to open the access database
		/// </summary>
		public static readonly string DBProvider = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=";

		/// <summary>
		/// Gets the assembly version and converts it to the current BRAROZO version used for
		/// compatibility checking
		/// </summary>
		/// <returns>BRAROZO version string</returns>
		private static string GetAssemblyVersion()
		{
				
			// Only Major, Minor and Build are used; Revision is left out, so assemblies that
			// differ only in Revision report the same version.
			Version v = Assembly.GetExecutingAssembly().GetName().Version; 
			return v.Major.ToString() + "." + v.Minor+ "."+ v.Build;
		}

		/// <summary>
		/// Current BRAROZO version accessed by COM and external applications
		/// </summary>
		public static string Version = GetAssemblyVersion();
		/// <summary>
		/// Current database password for all BRAROZO databases
		/// </summary>
		public static readonly string DBPassword = "******";
		/// <summary>
		/// Password string used to open the database
		/// </summary>
		public static readonly string DBPasswordString = "Jet OLEDB:Database Password=" + DBPassword;
		/// <summary>
		/// Name of the extranet database
		/// </summary>
		public static readonly string CentralDB = "bk.dat";
		/// <summary>
		/// BRAROZO sales number used for licence error messages
		/// </summary>
		public static readonly string BRAROZO_SALES = "0000 000 0001";
		/// <summary>
		/// BRAROZO support number used for licence error messages
		/// </summary>
		public static readonly string BRAROZO_SUPPORT = "0000 000 0002";
		/// <summary>
		/// BRAROZO Customer admin number used for licence error messages
		/// </summary>
		public static readonly string BRAROZO_CUSTADMIN = "0000 000 0003";
		/// <summary>
		/// The current help file
		/// </summary>
		public static string HelpFile;
		/// <summary>
		/// Stores the document generation password
		/// </summary>
		public static string DocumentPassword;
		/// <summary>
		/// Number of days a demo licence will run for
		/// </summary>
		public static readonly int DEMO_LICENCE_PERIOD = 7;

		/// <summary>
		/// Default to false until something sets them.
		/// </summary>
		public static bool MSWordInstalled = false;
		public static bool MSOutlookInstalled = false;
	}
}
