/*
 * Internal option sets for a command button: its role, its action, how it is displayed and its
 * font size.
 */
using System.Windows.Forms;

namespace Infragistics.Win.Ink
{
	internal enum CommandButtonRole
	{
		PerformAction,
		SimulateKey,
	}

	internal enum CommandButtonAction
	{
		None,
		Undo,
		Redo,
		Cut,
		Copy,
		Paste,
		Commit,
		Cancel,
		InkMode,
		KeyboardMode,
		Send,
		Numbers,
		Symbols,
	}

	internal enum CommandButtonDisplayStyle
	{
		/// <summary>
		/// Zero, so a default-initialized style is text only.
		/// </summary>
		DisplayTextOnly         = 0,
		DisplayImageOnly,
		DisplayKeycode,
		DisplayKeycodeEnhanced
	}

	internal enum CommandButtonFontSize
	{
		Small                   = 0,
		Large
	}
}
