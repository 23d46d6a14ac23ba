// Stand-in for AxSHDocVw.AxWebBrowser (the ActiveX web-browser control's Windows Forms wrapper),
// over System.Windows.Forms.WebBrowser: the members the own code calls.
using System.ComponentModel;
using System.Windows.Forms;

namespace AxSHDocVw
{
	public class AxWebBrowser : WebBrowser, ISupportInitialize
	{
		/// <summary>The saved control state of the designer; kept, not read.</summary>
		public AxHost.State OcxState { get; set; }

		public ContainerControl ContainingControl { get; set; }

		/// <summary>The ActiveX control's own flag; WebBrowser refuses Enabled, so it is only kept.</summary>
		public new bool Enabled { get; set; }

		/// <summary>
		/// The ActiveX form: every optional argument by ref. Flags are not used; the others go to
		/// WebBrowser.Navigate.
		/// </summary>
		public void Navigate(string URL, ref object Flags, ref object TargetFrameName, ref object PostData, ref object Headers)
		{
			Navigate(URL, TargetFrameName as string, PostData as byte[], Headers as string);
		}

		void ISupportInitialize.BeginInit()
		{
		}

		void ISupportInitialize.EndInit()
		{
		}
	}
}
