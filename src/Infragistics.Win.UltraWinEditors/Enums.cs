/*
 * Declares the enumerations used by the editor controls (the numeric type a numeric editor
 * handles, and identifiers for editor and picture box properties), plus an internal struct holding
 * two flags. None of these types has any behaviour of its own.
 */
namespace Infragistics.Win.UltraWinEditors
{
	using System;

	#region MethodInProgressFlags

	/// <summary>
	/// A value type with two public boolean fields. A default instance has both flags false.
	/// </summary>
	internal struct MethodInProgressFlags
	{
		public bool inOnEnter;
		public bool inOnLeave;
	}

	#endregion MethodInProgressFlags

	#region NumericType

	/// <summary>
	/// The type of numeric value handled by a numeric editor.
	/// </summary>
	public enum NumericType
	{
		/// <summary>
		/// Integer values
		/// </summary>
		Integer = 0,

		/// <summary>
		/// Double values
		/// </summary>
		Double = 1,
	}

	#endregion NumericType

	#region PropertyID

	/// <summary>
	/// Identifies the properties of the editor controls.
	/// </summary>
	public enum PropertyID
	{
		/// <summary>
		/// Every member has an explicit value, and they run from 0 to 75 with no gaps. Reordering
		/// the members keeps their numbers, and a new member needs its own unused value.
		/// </summary>
		Button = 0,
		Buttons = 1,
		DisplayStyle = 2,
		AcceptsReturn = 3,
		AcceptsTab = 4,
		AutoSize = 5,
		BorderStyle = 6,
		CharacterCasing = 7,
		HideSelection = 8,
		Lines = 9,
		MaxLength = 10,
		Modified = 11,
		Multiline = 12,
		PasswordChar = 13,
		ReadOnly = 14,
		Scrollbars = 15,
		SelectedText = 16,
		SelectionStart = 17,
		SelectionLength = 18,
		Text = 19,
		WordWrap = 20,
		NullText = 21,
		ContextMenu = 22,
		SelectedItem = 23,
		SelectedIndex = 24,
		ButtonAlignment = 25,
		ButtonStyle = 26,
		ButtonWidth = 27,
		DropDownListAlignment = 28,
		DropDownListWidth = 29,
		DropDownStyle = 30,
		HasMRUList = 31,
		MaxDropDownLines = 32,
		MaxDropDownItems = 33,
		MaxMRUItems = 34,
		SortStyle = 35,
		MRUList = 36,
		ShowFontTypeIndicator = 37,
		ShowFontNamesInFont = 38,
		FontSizeInPoints = 39,
		MinDate = 40,
		MaxDate = 41,
		DateTime = 42,
		MaskInput = 43,
		DataMode = 44,
		DisplayMode = 45,
		ClipMode = 46,
		FormatProvider = 47,
		FormatString = 48,
		DropDownCalendarAlignment = 49,
		DropDownButtonAlignment = 50,
		SpinButtonAlignment = 51,
		DropDownButtonDisplayStyle = 52,
		SpinButtonDisplayStyle = 53,
		Value = 54,
		MinValue = 55,
		MaxValue = 56,
		NumericType = 57,
		Appearance = 58,
		ImageList = 59,
		AlwaysInEditMode = 60,
		ImageTransparentColor = 61,
		AutoComplete = 62,
		Nullable = 63,
		PromptChar = 64,
		CalculatorStyle = 65,
		Format = 66,
		ShowMemoryButtons = 67,
		Visible = 68,
		ShowCustomButtons = 69,
		KeyCode = 70,
		KeyCodeAlternate = 71,
		ValueObject = 72,
		UseMnemonics = 73,
		FocusedIndex = 74,
		CheckedValue = 75,
	}

	#endregion PropertyID

	#region UltraPictureBoxPropertyIds

	/// <summary>
	/// Identifies the properties of the picture box control.
	/// </summary>
	public enum UltraPictureBoxPropertyIds
	{
		/// <summary>
		/// This is a separate enum from PropertyID, so names shared with it (Appearance,
		/// BorderStyle, AutoSize, ImageTransparentColor) have different numbers here. A value from
		/// one enum can't stand in for the other.
		/// </summary>
		Image = 0,
		Appearance = 1,
		DrawBorderShadow = 2,
		BorderStyle = 3,
		BorderShadowColor = 4,
		BorderShadowDepth = 5,
		MaintainAspectRatio = 6,
		ScaleImage = 7,
		AutoSize = 8,
		ImageTransparentColor = 9,
		Padding = 10,
		DefaultImage = 11,
	}

	#endregion UltraPictureBoxPropertyIds
}
