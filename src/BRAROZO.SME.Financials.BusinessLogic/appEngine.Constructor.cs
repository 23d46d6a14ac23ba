using BRAROZO.SME.Contact;

namespace BRAROZO.SME.Financials.BusinessLogic
{
	public partial class appEngine
	{
		/// <summary>
		/// Makes an engine on the company file of connectString. The error queue and the master
		/// lists are made here, empty, because AttachCompany only populates them. With
		/// bAttachCompany the company's session settings are read and the company is attached
		/// at once; without it the caller loads and attaches the company itself.
		/// </summary>
		public appEngine(string connectString, bool bAttachCompany)
		{
			this.exQueue = new ExceptionQueue();
			this.connectBroker = connectString;

			this.masterCustomerList = new cCustomerList();
			this.masterSupplierList = new cSupplierList();
			this.companyDefaultsList = new cDefaultsList();
			this.bankMasterList = new cBankList();
			this.bankAccountMasterList = new cBankAccountList();

			if (bAttachCompany)
			{
				// The settings look their currency codes up in the lookup codes that
				// AttachCompany makes, so the company is attached first.
				this.AttachCompany(connectString, new cCompany(connectString));
				this.LoadSettings(connectString);

				this.bankMasterList.Populate(connectString);
				this.bankAccountMasterList.Populate(connectString);
			}
		}
	}
}
