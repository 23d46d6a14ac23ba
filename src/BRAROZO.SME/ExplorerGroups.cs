namespace BRAROZO.SME
{
	/// <summary>
	/// The keys of the explorer bar groups; a group's key is also the category of the forms
	/// opened under it.
	/// </summary>
	public class ExplorerGroups
	{
		public string Companies { get { return "Companies"; } }
		public string Customers { get { return "Customers"; } }
		public string Suppliers { get { return "Suppliers"; } }
		public string Stock { get { return "Stock"; } }
		public string Banks { get { return "Banks"; } }
		public string Nominal { get { return "Nominal"; } }
		public string Generic { get { return "Generic"; } }
	}
}
