namespace Infragistics.Win.Ink
{
	/// <summary>
	/// Identifies the default input mode of the PenInputPanel.
	/// </summary>
	public enum InputMode
	{
		/// <summary>
		/// Identifies that the PenInputPanel should be Pen Input Mode by default.
		/// </summary>
		Ink,

		/// <summary>
		/// Identifies that the PenInputPanel should be Keyboard Input Mode by default.
		/// </summary>
		Keyboard,
	}

	/// <summary>
	/// Splits recognized or typed content into runs of text and runs of white space.
	/// </summary>
	internal enum SegmentType
	{
		Text,
		Space,
	}

	/// <summary>
	/// Chooses between free writing anywhere and writing one character per marked box; only these
	/// two layouts are defined.
	/// </summary>
	internal enum EditingMode
	{
		/// <summary>
		/// Specifies that the user can write ink anywhere on the ink area.
		/// </summary>
		FreeForm,

		/// <summary>
		/// Specifies that the user must write ink in marked boxes on the ink area.
		/// </summary>
		Boxed,
	}

	/// <summary>
	/// This enumeration contains the id's for all public/protected events exposed on a <see cref="UltraInkProvider"/>.
	/// </summary>
	public enum UltraInkProviderEventIds
	{
		/// <summary>
		/// Identifies the 'MouseEnterElement' event of the UltraInkProvider.
		/// </summary>
		MouseEnterElement,		

		/// <summary>
		/// Identifies the 'MouseLeaveElement' event of the UltraInkProvider.
		/// </summary>
		MouseLeaveElement,		

		/// <summary>
		/// Identifies the 'PenInputPanelDroppingDown' event of the UltraInkProvider.
		/// </summary>
		PenInputPanelDroppingDown,		
		
		/// <summary>
		/// Identifies the 'PenInputPanelClosedUp' event of the UltraInkProvider.
		/// </summary>
		PenInputPanelClosedUp,		

		/// <summary>
		/// Specifies the Last EventId.
		/// </summary>
		[System.ComponentModel.EditorBrowsableAttribute( System.ComponentModel.EditorBrowsableState.Never)]
		LastEventId = PenInputPanelClosedUp,		

	}

	/// <summary>
	/// Used by the GetEventList method of the UltraInkProvider to retrieve specific groups of
	/// events.
	/// </summary>
	public enum UltraInkProviderEventGroups
	{
		/// <summary>
		/// All Events.
		/// </summary>
		AllEvents,		

		/// <summary>
		/// All 'Before' Events.
		/// </summary>
		BeforeEvents,		

		/// <summary>
		/// All 'After' Events.
		/// </summary>
		AfterEvents,		

	}

	/// <summary>
	/// An enumeration of all <see cref="UltraInkProvider"/> Properties.
	/// </summary>
	public enum PropertyIds
	{
		/// <summary>
		/// Identifies the <see cref="UltraInkProvider.Appearance"/> property.
		/// </summary>
		Appearance = 1,		

		/// <summary>
		/// Identifies the <see cref="UltraInkProvider.Appearances"/> property.
		/// </summary>
		Appearances,		

		/// <summary>
		/// Identifies the <see cref="UltraInkProvider.InputMode"/> property.
		/// </summary>
		InputMode,		

		/// <summary>
		/// Identifies the <see cref="UltraInkProvider.InputModeSelectable"/> property.
		/// </summary>
		InputModeSelectable,		

		/// <summary>
		/// Identifies the <see cref="UltraInkProvider.ShowGesturePanel"/> property.
		/// </summary>
		ShowGesturePanel,		

		/// <summary>
		/// Identifies the <see cref="UltraInkProvider.GesturePanelAppearance"/> property.
		/// </summary>
		GesturePanelAppearance,		

		/// <summary>
		/// Identifies the <see cref="UltraInkProvider.InkAreaAppearance"/> property.
		/// </summary>
		InkAreaAppearance,		

		/// <summary>
		/// Identifies the <see cref="UltraInkProvider.TextAreaAppearance"/> property.
		/// </summary>
		TextAreaAppearance,		

		/// <summary>
		/// Identifies the <see cref="UltraInkProvider.TextRecognitionDelay"/> property.
		/// </summary>
		TextRecognitionDelay,		

		/// <summary>
		/// Identifies the <see cref="UltraInkProvider.PenThickness"/> property.
		/// </summary>
		PenThickness,		

		/// <summary>
		/// Identifies the <see cref="UltraInkProvider.PenPressureIgnored"/> property.
		/// </summary>
		PenPressureIgnored,		

		/// <summary>
		/// Identifies the <see cref="UltraInkProvider.MaskCharacterAppearance"/> property.
		/// </summary>
		MaskCharacterAppearance,		

		/// <summary>
		/// Identifies the <see cref="UltraInkProvider.ActiveMaskCharacterAppearance"/> property.
		/// </summary>
		ActiveMaskCharacterAppearance,		

		/// <summary>
		/// Identifies the <see cref="UltraInkProvider.InvalidMaskCharacterAppearance"/> property.
		/// </summary>
		InvalidMaskCharacterAppearance,		

		/// <summary>
		/// Identifies the <see cref="UltraInkProvider.ShowInkButton"/> property.
		/// </summary>
		ShowInkButton,		
	}
}
