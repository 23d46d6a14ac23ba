using System.ComponentModel;
using System.Security.Permissions;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Security.Cryptography;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.ComponentModel.Design.Serialization;

namespace Infragistics.Win.UltraWinDock
{
	#region UITypeEditor classes
	/// <summary>
	/// Provides a GUI editor for the DockablePanesCollection Editor
	/// </summary>
	[DesignTimeVisible( true )] 
	public class DockablePanesCollectionEditor : UITypeEditor
	{
		/// <summary>
		/// Returns the editing style for the collection editor
		/// </summary>
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			// No drop-down or modal editor is offered, so the collection cannot be edited from the
			// property grid this way.
			return UITypeEditorEditStyle.None;
		}
	}
	#endregion
}
