namespace Infragistics.Win.UltraWinTree.Design
{
	using System;
	using System.ComponentModel;
	using System.ComponentModel.Design;
	using System.Windows.Forms;

	/// <summary>
	/// Class that implements UltraTree specific design-time
	/// functionality such as Verbs and disabling properties
	/// </summary>
	public class UltraTreeDesigner : UltraControlDesigner
	{
		bool verbsAdded = false;


		private DesignerVerb verbLoadSaveConfiguration	= null;


		/// <summary>
		/// Gets the verbs.
		/// </summary>
		public override DesignerVerbCollection Verbs
		{
			get
			{
				DesignerVerbCollection verbs = base.Verbs;
				
				if (!verbsAdded && null != verbs) 
				{ 
					if ( this.Component is UltraTree)
					{
						this.verbLoadSaveConfiguration = new DesignerVerb( Infragistics.Shared.SR.GetString("DesigntimeVerbLoadSaveConfiguration"), new EventHandler( this.LoadSaveConfiguration) );
						verbs.Add(this.verbLoadSaveConfiguration);
					}

					this.verbsAdded = true;
				}

				SetVerbsEnabledStatus( this.Component as UltraTree );

				return verbs;
			}
		}

		/// <summary>
		/// This function is called after we get a reference to the component,
		/// control is typically used to add/remove verbs on the context menu
		/// for a control
		/// </summary>
		/// <param name="component"></param>
		public override void Initialize(IComponent component)
		{
			base.Initialize (component);

			UltraTree tree = component as UltraTree;

			SetVerbsEnabledStatus( tree );
		}

		/// <summary>
		/// Event handler which is invoked when the load save configuration verb is clicked.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void LoadSaveConfiguration( object sender, System.EventArgs e )
		{
			try
			{
				UltraTree tree = (UltraTree)this.Component;

				LoadSaveDialog dlg = new LoadSaveDialog( tree );

				if ( null != tree )
					dlg.ShowDialog( tree );
				else
					dlg.ShowDialog( );
			}
			catch ( Exception )
			{
			}
		}

		/// <summary>
		/// Sets the enabled status of various verbs based on the state of the <paramref name="tree"/>
		/// </summary>
		/// <param name="tree"></param>
		private void SetVerbsEnabledStatus( UltraTree tree )
		{
			if ( null == this.verbLoadSaveConfiguration )
				return;

			if ( null == tree )
				return;

			this.verbLoadSaveConfiguration.Enabled = ! this.Inherited;
		}
	}
}
