/*
 * Design-time designer for the chart control: it hides properties named by the component and adds
 * a verb that opens a layout wizard for the component.
 */
using System;
using System.Collections;
using System.ComponentModel.Design;
using System.Windows.Forms.Design;
using Infragistics.UltraChart.Core.Primitives;


namespace Infragistics.Win.UltraWinChart.WinChartHelper
{
	public class UltraWinChartDesigner : ControlDesigner
	{
		private Infragistics.UltraChart.Resources.Editor.LayoutWizard Wizard;

		public UltraWinChartDesigner() 
		{
			Wizard = Infragistics.UltraChart.Resources.Editor.LayoutWizard.Create();
		}

		protected override void PostFilterProperties(IDictionary properties) 
		{
			// Removes each property whose name matches an entry's ToString from the component's
			// list before the base filtering runs; a null list removes nothing.
			ArrayList list = ((Infragistics.UltraChart.Resources.IChartComponent)Component).GetComponentInfo();

			if (list != null) 
			{
				foreach (var property in list) 
				{
					if (properties.Contains(property.ToString()))
						properties.Remove(property.ToString());
				}
			}

			base.PostFilterProperties(properties);
		}

		public override DesignerVerbCollection Verbs 
		{
			get
			{
				// A new collection is built on each read: the base verbs followed by one verb that
				// runs SaveLoadLayout.
				DesignerVerbCollection verbs = new DesignerVerbCollection();

				verbs.AddRange(base.Verbs);

				verbs.Add(new DesignerVerb(SR.GetString("SR_48"), new EventHandler(SaveLoadLayout)));
				return verbs;
			}
		}

		public void SaveLoadLayout(object o, EventArgs e)
		{
			if (null != Wizard)
			{
				Wizard.Component = Component;

				Wizard.Show();
			}
		}
	}
}
