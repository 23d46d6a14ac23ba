// Stand-in for the ADODBToolset COM helper (DBToolSetClass) that the data migration (BRAROZO.Core.DataAccess.DataMigration) calls to make a Jet
// file and save queries in it; it does that work through the ADOX stand-in beside it.
namespace ADODBToolset
{
	public class DBToolSetClass
	{
		public void CreateDatabase(string connectString)
		{
			((ADODB.Connection)new ADOX.Catalog().Create(connectString)).Close();
		}

		public void CreateQuery(string connectString, string name, string sql)
		{
			var catalog = new ADOX.Catalog();
			var connection = new ADODB.Connection();
			connection.Open(connectString);
			try
			{
				catalog.ActiveConnection = connection;
				catalog.Procedures.Append(name, new ADODB.Command { Name = name, CommandText = sql });
			}
			finally
			{
				connection.Close();
			}
		}

		/// <summary>Jet takes the parameters of a saved query from its text, so this saves it as CreateQuery does.</summary>
		public void CreateParameterQuery(string connectString, string name, string sql)
		{
			CreateQuery(connectString, name, sql);
		}
	}
}
