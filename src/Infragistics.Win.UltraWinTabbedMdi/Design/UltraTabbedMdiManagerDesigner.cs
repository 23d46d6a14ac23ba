#region Using directives

using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Diagnostics.CodeAnalysis;
using Infragistics.Win.Design;
using Infragistics.Win.UltraWinTabbedMdi;
using Infragistics.Win.UltraWinTabs;
using Infragistics.Shared;
using System.Windows.Forms;

#endregion // Using directives

namespace Infragistics.Win.UltraWinTabbedMdi.Design
{
	/// <summary>
	/// Designer for the UltraTabbedMdiManager component
	/// </summary>
	[System.Diagnostics.CodeAnalysis.SuppressMessage( "Microsoft.Maintainability", "CA1506:AvoidExcessiveClassCoupling" )]
	public class UltraTabbedMdiManagerDesigner : Infragistics.Win.Design.UltraComponentManagerDesigner
	{
		#region Constructor

		/// <summary>
		/// Constructs a new UltraTabbedMdiManagerDesigner object.
		/// </summary>
		public UltraTabbedMdiManagerDesigner( ) : base( )
		{			
		}

		#endregion // Constructor

		/// <summary>
		/// The associated UltraTabbedMdiManager instance.
		/// </summary>
		private UltraTabbedMdiManager Manager
		{
			get
			{
				return this.Component as UltraTabbedMdiManager;
			}
		}

		private IDesignerHost DesignerHost 
		{
			get
			{
				return this.GetService( typeof( IDesignerHost ) ) as IDesignerHost;
			}
		}

		// set up associations
		#region Initialize

		/// <summary>
		/// Initialized the designer.
		/// </summary>
		/// <param name="component">The component associated with the designer</param>
		public override void Initialize( IComponent component )
		{
			// Verify the correct type is being associated.
			//
			if ( !( component is UltraTabbedMdiManager ) )
				throw new NotSupportedException( SR.GetString( null, "LE_V2_Exception_4" )  );

			// Perform Base Class Initialization.
			//
			base.Initialize( component );

			// Avoid situations where there are multiple instances of UltraTabbedMdiManager
			// on the form.
			EnsureOnlyOneInstance();

		}

		/// <summary>
		/// Throws when the designer's container already holds another UltraTabbedMdiManager, which
		/// limits each designed form to one manager. Without a host or container nothing is
		/// checked.
		/// </summary>
		private void EnsureOnlyOneInstance()
		{
			IDesignerHost host = DesignerHost;
			if ( host == null )
				return;

			// Get access to the Root Component
			//
			IComponent rootComponent = host.RootComponent;

			if ( host.Container == null )
				return;

			foreach ( object o in host.Container.Components )
			{
				// The manager being designed is itself in the container, so it has to be excluded
				// from the comparison.
				if ( o is UltraTabbedMdiManager && o != Manager )
					throw new NotSupportedException( SR.GetString( null, "LE_V2_Exception_63" )  );
			}
		}

		/// <summary>
		/// Called when the designer is instantiated for the first time.
		/// </summary>
		public override void OnSetComponentDefaults()
		{
			base.OnSetComponentDefaults();
			this.SetHostControl();
		}

		/// <summary>
		/// Ties the manager to the designed form; it does nothing when the root component is not a
		/// Form, for example when designing a UserControl.
		/// </summary>
		private void SetHostControl()
		{
			IDesignerHost host = this.DesignerHost;

			if ( host != null )
			{
				Form hostForm = host.RootComponent as Form;
				if ( hostForm == null )
					return;

				this.Manager.MdiParent = hostForm;
			}
		}

		/// <summary>
		/// Initialize the non-default state of the component.
		/// </summary>
		public override void InitializeNonDefault()
		{
			base.InitializeNonDefault();
			// Checked again here because this path can run without Initialize having checked for a
			// duplicate on this form.
			this.EnsureOnlyOneInstance();
			this.SetHostControl();
		}
		#endregion // Initialize

		#region PostFilterProperties

		/// <summary>
		/// Called when attributes are applied to a designer
		/// </summary>
		/// <param name="properties">Properties to be changed</param>
        protected override void PostFilterProperties( IDictionary properties )
		{
			base.PostFilterProperties( properties );
			// TabGroups and HiddenTabs are hidden from the property grid at design time.
			properties.Remove( "TabGroups" );
			properties.Remove("HiddenTabs");
		}
		#endregion
	}
}
