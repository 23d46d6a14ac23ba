/*
 * Declares an internal contract linking an UltraTabbedMdiManager and its MdiClient to a window
 * object that exposes a handle, an active state and border handling.
 */
using System;
using System.Runtime;
using System.Security.Permissions;
using System.Windows.Forms;

using Infragistics.Win;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinTabbedMdi
{
    #region IMdiClientWindow
    internal interface IMdiClientWindow
	{
		void Unsubclass( );

		void VerifyBorderStyle();

		void BorderColorChanged();
		
		bool IsActive { get; }

		IntPtr Handle { get; }

		bool Activate(UltraTabbedMdiManager manager, MdiClient mdiClient);
	}
    #endregion IMdiClientWindow
}
