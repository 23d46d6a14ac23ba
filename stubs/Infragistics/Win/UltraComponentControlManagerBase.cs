// Stand-in for Infragistics.Win.UltraComponentControlManagerBase (Infragistics WinForms controls): the base of components
// that manage the controls of a form, here the tabbed MDI manager.
using System.ComponentModel;

namespace Infragistics.Win
{
    public abstract class UltraComponentControlManagerBase : Component, ISupportInitialize
    {
        public bool Enabled { get; set; } = true;

        public void BeginInit() { }

        public void EndInit() { }
    }
}
