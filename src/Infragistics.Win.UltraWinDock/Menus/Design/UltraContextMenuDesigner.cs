/*
 * Gives an UltraContextMenuManager its design-time behaviour: when the component gets its
 * defaults, the designer host creates a nested UltraContextMenu for it, and that menu is reported
 * as an associated component. From Initialize until Dispose the designer also listens for
 * selection changes and moves selection away from nested menus, back to the manager if nothing
 * else remains.
 */
namespace Infragistics.Win.UltraWinDock.Menus.Design
{	
	using System.ComponentModel.Design;
	using System.Collections;


	
	public class UltraContextMenuDesigner : Infragistics.Shared.UltraComponentDesigner
	{
		public UltraContextMenuDesigner() { }

		private void HookSelectionService()
		{			
			ISelectionService selSvr = GetService(typeof(ISelectionService)) as ISelectionService;

			if(selSvr != null)
				selSvr.SelectionChanging += new System.EventHandler(this.OnDesignerSelectionChanging);
		}
            

		private void UnhookSelectionService()
		{
			ISelectionService selSvr = GetService(typeof(ISelectionService)) as ISelectionService;
            if(selSvr != null)
				selSvr.SelectionChanging -= new System.EventHandler(this.OnDesignerSelectionChanging);
		}



		/// <summary>
		/// Only the first selected component decides whether to act, since the loop breaks on its
		/// first pass either way. For example, a selection of menu and button becomes just the
		/// button, and a selection of only menus becomes the manager.
		/// </summary>
		private void OnDesignerSelectionChanging(object sender, System.EventArgs e)
		{	
			bool found = false;

			ISelectionService selSvr = GetService(typeof(ISelectionService)) as ISelectionService;

			if(selSvr == null)
				return;

			ICollection selComps = selSvr.GetSelectedComponents();

			// Check for the selComps to be null
			//
			if(selComps == null)
				return;
			
			foreach(object o in selComps)
			{				
				if(!(o is UltraContextMenuManager.UltraContextMenu))
				{
					break;
				}
				
				found = true;
				break;
			}

			if(!found)			
				return;
			
			ArrayList selected = new ArrayList(selComps);
			
			// Walking backwards keeps indices valid while RemoveAt shifts later items down.
			for(int i = selected.Count - 1; i >= 0; i--)
			{
				if(selected[i] is UltraContextMenuManager.UltraContextMenu)
					selected.RemoveAt(i);
			}

			if(selected.Count == 0)
				selected.Add(this.Component);

			selSvr.SetSelectedComponents(selected, SelectionTypes.Replace);
		}


        public override void Initialize(System.ComponentModel.IComponent component)
		{
			base.Initialize(component);

			this.HookSelectionService();
		}
        

		protected override void Dispose(bool disposing)
		{
			this.UnhookSelectionService();
			base.Dispose(disposing);
		}



		public override void OnSetComponentDefaults()
		{
			base.OnSetComponentDefaults ();
			IDesignerHost host = GetService(typeof(IDesignerHost)) as IDesignerHost;

			if(host != null)
			{
				// Creating through the host adds the menu to the design container. If the result
				// is not an UltraContextMenu, the cast gives null and ContextMenu is set to null.
				UltraContextMenuManager.UltraContextMenu cm = host.CreateComponent(typeof(UltraContextMenuManager.UltraContextMenu)) as UltraContextMenuManager.UltraContextMenu;

				((UltraContextMenuManager)this.Component).ContextMenu = cm;
			}			
		}

        public override System.Collections.ICollection AssociatedComponents
		{
			get
			{
				UltraContextMenuManager cm = this.Component as UltraContextMenuManager;

				if(cm != null)
				{
					System.ComponentModel.Component[] comps = new System.ComponentModel.Component[1];
					
					comps[0] = cm.ContextMenu;
                    return comps;
				}
				
				return null;
			}
		}
	}
}
