/*
 * Reports an edit style of None, so a property using this UITypeEditor shows no dropdown or dialog
 * button in the property grid.
 */
#region Using directives

using System.ComponentModel;
using System.Drawing.Design;


#endregion Using directives

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// SubObjectArrayEditorNone
	/// </summary>
	[System.ComponentModel.DesignTimeVisible(true)]
	public class SubObjectArrayEditorNone : UITypeEditor
	{
		/// <summary>
		/// The context is ignored, so every property gets the same style.
		/// </summary>
		public override System.Drawing.Design.UITypeEditorEditStyle GetEditStyle( System.ComponentModel.ITypeDescriptorContext context )
		{
			return System.Drawing.Design.UITypeEditorEditStyle.None;
		}

	}
}
