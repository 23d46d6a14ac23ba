using Infragistics.Shared;

namespace Infragistics.Win.UltraWinListBar
{
	/// <summary>
	/// Item Text UIElement.
	/// </summary>
	public class ItemTextUIElement : TextUIElement
	{
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="parent">Parent Element.</param>
		/// <param name="text">Text to draw.</param>
		public ItemTextUIElement( UIElement parent, string text) : base (parent, text )
		{
		}

		#region PositionChildElements
		
		/// <summary>
		/// Overridden to do nothing.
		/// </summary>
		protected override void PositionChildElements()
		{
		}
		#endregion //PositionChildElements		

		#region WrapText

		/// <summary>
		/// Always wraps text since item text might be longer than item.
		/// </summary>
		public override bool WrapText
		{
			// Always wrap the text since the item text may be longer
			// than the item area.
			// 
			get { return true; }
		}

		#endregion // WrapText

	}
}
