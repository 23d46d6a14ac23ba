using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.ComponentModel;
using System.ComponentModel.Design;
using Infragistics.Shared;
using Infragistics.Win.UltraWinDock.Serialization;

namespace Infragistics.Win.UltraWinDock.Design
{
	/// <summary>
	/// Property tab that shows the pane settings of a control hosted by a dock manager.
	/// </summary>
	public class ControlPanePropertyTab : PropertyTab
	{
		/// <summary>
		/// Owned by this tab and disposed in Dispose.
		/// </summary>
		private Bitmap bitmap;
		private IServiceProvider provider = null;

		/// <summary>
		/// Initializes a new instance of ControlPanePropertyTab.
		/// </summary>
		public ControlPanePropertyTab(IServiceProvider provider)
		{
			this.provider = provider;
			// Loaded once per tab instance and returned by the Bitmap property.
			this.bitmap = GetPropertyPageImage();
		}

		/// <summary>
		/// Load the bitmap associated with our image.
		/// </summary>
		private Bitmap GetPropertyPageImage()
		{
			// NOTE: This image is added in the project as an embedded resource, and therefore requires no additional resource cleanup
			System.IO.Stream stream = typeof(UltraDockManager).Module.Assembly.GetManifestResourceStream( typeof(UltraDockManager), "UltraDockManager.bmp" );
			// The resource name is resolved relative to the namespace of UltraDockManager.
			return Image.FromStream( stream) as Bitmap;
		}	

		/// <summary>
		/// Retrieve the IDesignerHost from the ServiceProvider.
		/// </summary>
		private IDesignerHost DesignerHost
		{
			get
			{
				return provider.GetService(typeof(IDesignerHost)) as IDesignerHost;
			}
		}

		/// <summary>
		/// Retrieve the DockManager from the DesignerHost.
		/// </summary>
		private UltraDockManager DockManager
		{
			get
			{
				IDesignerHost designer = this.DesignerHost;
				if (designer == null)
					return null;

				if (designer.Container == null)
					return null;

				// The first UltraDockManager in the container is used, and any others are ignored.
				foreach(object component in designer.Container.Components)
				{
					if (component is UltraDockManager)
						return (UltraDockManager)component;
				}

				return null;
			}
		}

		/// <summary>
		/// Determine if this property tab can extend the passed object.
		/// </summary>
		/// <param name="extendee">Component to validate.</param>
		public override bool CanExtend(object extendee)
		{
			// This tab applies to Control objects.
			Control control = extendee as Control;
			if (control == null)
				return false;

			UltraDockManager manager = this.DockManager;
			if (manager == null)
				return false;

			// The tab is offered only for controls hosted by a pane of that manager.
			return manager.PaneFromControl(control) != null;
		}

		/// <summary>
		/// Release unmanaged resources.
		/// </summary>
		/// <param name="disposing">True if disposing, otherwise false.</param>
		protected override void Dispose(bool disposing)
		{
			// Release our bitmap resource
			if (disposing)
			{
				if (this.bitmap != null)
				{
					this.bitmap.Dispose();
					this.bitmap = null;
				}
			}

			base.Dispose(disposing);
		}

		/// <summary>
		/// Returns a collection of property descriptors for the specified component.
		/// </summary>
		/// <param name="component">Component to retrieve properties for.</param>
		/// <param name="attributes">Attributes for evaluating against component.</param>
		public override PropertyDescriptorCollection GetProperties(object component, Attribute[] attributes)
		{
			return GetProperties(null, component, attributes);
		}

		/// <summary>
		/// Returns a collection of property descriptors for the specified component.
		/// </summary>
		/// <param name="context">Context for evaluating the component.</param>
		/// <param name="component">Component to retrieve properties for.</param>
		/// <param name="attributes">Attributes for evaluating against component.</param>
		public override PropertyDescriptorCollection GetProperties(ITypeDescriptorContext context, object component, Attribute[] attributes)
		{
			UltraDockManager manager = this.DockManager;
			DockableControlPane pane = manager == null ? null : manager.PaneFromControl(component as Control);
			if (manager == null || pane == null)
			{
				// A control with no pane gets no properties. Non-controls fall back to their
				// converter, then to TypeDescriptor.
				if (component is Control)
					return null;
				TypeConverter converter = TypeDescriptor.GetConverter(component);
				if (converter != null)
					return converter.GetProperties(context, component, attributes);

				return TypeDescriptor.GetProperties(component, attributes);
			}

			// Check against designer type inheritance.
			//
			if ( manager.IsInheritedPane(pane) )
				return null;

			// Load the properties from the DockableControlPane.
			// Remove the "Control" property declared in the DockableControlPane class.
			TypeConverter paneConverter = TypeDescriptor.GetConverter(pane);
			// The pane's properties are read without a context, whatever context this method
			// received.
			PropertyDescriptorCollection paneProps = paneConverter.GetProperties(null, pane, attributes);
			ArrayList list = new ArrayList();
			foreach(PropertyDescriptor prop in paneProps)
			{
				if (prop.Name == "Control")
					continue;
				
				// Forward all visible/browsable attributes to this property.
				AttributeCollection attribs = prop.Attributes;
				Attribute[] attrs = new Attribute[attribs.Count];
				attribs.CopyTo(attrs, 0);

				// Add this to our list of property descriptors.
				SurrogatePropertyDescriptor propertyDesc = new SurrogatePropertyDescriptor(pane, component, prop, attrs);
				// Each surrogate is listed against the selected control but reads and writes the
				// pane.
				list.Add(propertyDesc);
			}

			// Return our properties.
			return new PropertyDescriptorCollection(list.ToArray(typeof(PropertyDescriptor)) as PropertyDescriptor[]);
		}

		/// <summary>
		/// Returns a 16x16 pixel bitmap to represent this property tab.
		/// </summary>
		public override System.Drawing.Bitmap Bitmap
		{
			get { return this.bitmap; }
		}

		/// <summary>
		/// Gets the name of the tab.  The name of the tab is valid only within the scope of a project.
		/// </summary>
		public override string TabName
		{
			get { return SR.GetString("ControlPanePropertyTabName"); }
		}

		/// <summary>
		/// Describes a surrogate property for a DockableControlPane.
		/// </summary>
		private class SurrogatePropertyDescriptor : PropertyDescriptor
		{
			/// <summary>
			/// Every value operation ignores its component argument and targets propComponent, the
			/// pane.
			/// </summary>
			private PropertyDescriptor baseDescriptor = null;
			private object component = null;
			private object propComponent = null;

			/// <summary>
			/// Initializes a new instance of a SurrogatePropertyDescriptor.
			/// </summary>
			/// <param name="propComponent">Actual target component</param>
			/// <param name="component">Pass-through component.</param>
			/// <param name="baseDescriptor">Base descriptor to forward to.</param>
			/// <param name="attributes">Attributes for Visibility.</param>
			public SurrogatePropertyDescriptor(object propComponent, object component, PropertyDescriptor baseDescriptor, Attribute[] attributes) 
				: base(baseDescriptor.Name, attributes)
			{
				this.propComponent = propComponent;
				this.component = component;
				this.baseDescriptor = baseDescriptor;
			}

			/// <summary>
			/// When overridden in a derived class, indicates whether value of this property needs to be persisted. In other words, it indicates whether the state of the property is distinct from when the component is first instantiated. If there is an instance of DefaultValueAttribute, this method uses that value to determine whether the property needs to be persisted.
			/// </summary>
			/// <param name="component">The component with which to use this property descriptor.</param>
			public override bool CanResetValue(object component)
			{
				return baseDescriptor.CanResetValue(propComponent);
			}

			/// <summary>
			/// When overridden in a derived class, gets the type of the component this property is bound to.
			/// </summary>
			public override Type ComponentType
			{
				// Reports the control's type so the grid treats the property as belonging to the
				// selected control.
				get { return component.GetType(); }
			}

			/// <summary>
			/// When overridden in a derived class, gets the current value of the property on a component.
			/// </summary>
			/// <param name="component">The component with the property for which to retrieve the value.</param>
			public override object GetValue(object component)
			{
				return baseDescriptor.GetValue(propComponent);
			}

			/// <summary>
			/// When overridden in a derived class, gets a value indicating whether this property is read-only.
			/// </summary>
			public override bool IsReadOnly
			{
				get { return baseDescriptor.IsReadOnly; }
			}

			/// <summary>
			/// When overridden in a derived class, gets the type of the property.
			/// </summary>
			public override Type PropertyType
			{
				get { return baseDescriptor.PropertyType; }
			}

			/// <summary>
			/// When overridden in a derived class, resets the value for this property of the component to the default value.
			/// </summary>
			/// <param name="component">The component with the property value that is to be reset to the default value.</param>
			public override void ResetValue(object component)
			{
				baseDescriptor.ResetValue(propComponent);
			}

			/// <summary>
			/// When overridden in a derived class, sets the value of the component to a different value.
			/// </summary>
			/// <param name="component">The component with the property value that is to be set.</param>
			/// <param name="value">The new value.</param>
			public override void SetValue(object component, object value)
			{
				baseDescriptor.SetValue(propComponent, value);
			}

			/// <summary>
			/// When overridden in a derived class, indicates whether reset causes the value of this property to change.
			/// </summary>
			/// <param name="component">The component to test for this method.</param>
			public override bool ShouldSerializeValue(object component)
			{
				return baseDescriptor.ShouldSerializeValue(propComponent);
			}
		}
	}
}
