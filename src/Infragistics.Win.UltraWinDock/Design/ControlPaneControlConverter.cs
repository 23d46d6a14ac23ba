using System;
using System.ComponentModel;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinDock.Design
{
	/// <summary>
	/// Reference converter that limits the controls that may be assigned to a dockable control pane.
	/// </summary>
	public class ControlPaneControlConverter : ReferenceConverter
	{
		/// <summary>
		/// Initializes a new instance of ControlPaneControlConverter with the given type.
		/// </summary>
		/// <param name="type">Type to convert to/from.</param>
		public ControlPaneControlConverter( Type type ) : base( type )
		{
		}

		/// <summary>
		/// Determines if the specified value is an allowed default.
		/// </summary>
		/// <param name="context">Context information for the component.</param>
		/// <param name="value">Value to check validation on.</param>
		/// <returns>True if valid value, otherwise False.</returns>
		protected override bool IsValueAllowed(ITypeDescriptorContext context, object value)
		{
			// Null values and non-controls are never offered.
			if ( value == null )
				return false;

			System.Windows.Forms.Control control = value as System.Windows.Forms.Control;

			if ( control == null )
				return false;

			// We shouldn't be pointing to these guys
			if ( ( value is IDockingArea ) ||
				( value is DockControlBase ) ||
				( value is System.Windows.Forms.Form ) )
				return false;

			// Without a context there is no pane to check against, so the value is rejected.
			if (context == null)
				return false;

			// The pane's current control is accepted before the checks below, so the current value
			// stays listed.
			DockableControlPane pane = context.Instance as DockableControlPane;

			// check to see if this control is the current control returned from the pane -- if so,
			// we definately need to allow it back in
			if ( pane.Control == value )
				return true;

            // If the pane doesn't have a manager then we don't
            // want these.
            if (pane.Manager == null)
                return false;

			// check to see if another pane already contains this control -- we don't want two
			// panes pointing to the same control.
			if (pane.Manager.ControlPanes.Contains(control))
				return false;

			// Disallow inclusion of docked controls.
			if (control.Dock == System.Windows.Forms.DockStyle.Fill)
				return false;

			// At this point the control is not owned by another pane and is not Fill-docked.
			return true;
		}

		/// <summary>
		/// Retrieves a collection of standard values obtained from the context.
		/// </summary>
		/// <param name="context">Context information for the component.</param>
		public override StandardValuesCollection GetStandardValues( ITypeDescriptorContext context )
		{
			// Strip out null values returned by the base class.
			StandardValuesCollection baseValues = base.GetStandardValues(context);

			// The array size assumes the base list holds exactly one null entry.
			object[] values = new object[baseValues.Count - 1];
			int counter = 0;
			foreach(object value in baseValues)
			{
				if (value != null)
				{
					values[counter] = value;
					counter++;
				}
			}
			return new StandardValuesCollection(values);
		}

	}
}
