namespace BRAROZO.SME.Financials.Win.Events
{
	/// <summary>
	/// The status bar panels. A panel's key is its name here, so a value is turned into its key
	/// with ToString.
	/// </summary>
	public enum StatusBarPanels
	{
		Information,
		FormMode,
		DateTalk,
		Status,
		RunDate,
		ClientSync,
		DesktopDrive,
		CURRENTMODE,
		m_centerpanel,
		Message,
		Panel1,
		ProgressMessage
	}
}
