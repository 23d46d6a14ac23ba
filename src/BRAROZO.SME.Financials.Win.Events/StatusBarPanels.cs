namespace BRAROZO.SME.Financials.Win.Events
{
	/// <summary>
	/// The status bar panels. A panel's key is its name here, so a value is turned into its key
	/// with ToString. FinApp adds four panels (DesktopDrive, DateTalk, ClientSync, RunDate); every
	/// other name is one of them: the messages go to DateTalk, the company mode to ClientSync.
	/// </summary>
	public enum StatusBarPanels
	{
		Information = DateTalk,
		FormMode = ClientSync,
		DateTalk = 2,
		Status = DateTalk,
		RunDate = 4,
		ClientSync = 5,
		DesktopDrive = 6,
		CURRENTMODE = ClientSync,
		m_centerpanel = DateTalk,
		Message = DateTalk,
		Panel1 = DateTalk,
		ProgressMessage = DateTalk
	}
}
