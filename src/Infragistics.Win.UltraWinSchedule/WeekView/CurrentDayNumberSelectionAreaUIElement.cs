using System;
using Infragistics.Win.UltraWinSchedule.WeekView;

namespace Infragistics.Win.UltraWinSchedule.WeekView
{
	/// <summary>
	/// UIElement used to display the effective appearance of the Current Date Block tiem slot note on top of 
	/// the day header text, to highlight it for better activation indication.
	/// </summary>
	public class CurrentDayNumberSelectionAreaUIElement : UIElement
	{
		private string text = string.Empty;

		public CurrentDayNumberSelectionAreaUIElement(UIElement parent, string text) 
			: base(parent)
		{
			// The constructor and reuse both go through Initialize, so a fresh element and a
			// reused one store their text the same way.
			this.Initialize(text);
		}

		internal void Initialize(string text)
		{
			this.text = text;
		}

		protected override void PositionChildElements()
		{
			UIElementsCollection oldElements = this.ChildElements;
			this.childElementsCollection = null; 

			TextUIElement existingTextElement =
			    UIElement.ExtractExistingElement(oldElements, typeof(TextUIElement), true) as TextUIElement;

			if (existingTextElement == null)
				existingTextElement = new TextUIElement(this, this.text);
			else
				existingTextElement.Text = this.text;

			// The text fills the area inside the borders, and the text element is reused across
			// layout passes when one exists.
			existingTextElement.Rect = this.RectInsideBorders;
			this.ChildElements.Add(existingTextElement);
		}

		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			UltraWeekView eventManager = this.Control as UltraWeekView;
			// Today's date is always used rather than this element's own date, since the highlight
			// is only ever created for today's header.
			eventManager.ResolveSelectedDayHeaderAppearance(DateTime.Today, ref appearance, ref requestedProps);
		}
	}
}
