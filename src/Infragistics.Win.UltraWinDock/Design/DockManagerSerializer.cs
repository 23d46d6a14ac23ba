#region Using directives

using Infragistics.Win.UltraWinDock.Design;

using System;
using System.Windows;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;

#endregion Using directives

namespace Infragistics.Win.UltraWinDock.Design
{
	#region DockManagerSerializer Class

	/// <summary>
	/// CodeDomSerializer derived class used to serialize <see cref="UltraDockManager"/> properties.
	/// </summary>
	/// <seealso cref="DockManagerDesigner"/>
	/// <seealso cref="UltraDockManager"/>
	public class DockManagerSerializer : CodeDomSerializer
	{
		/// <summary>
		/// Deserializes the CodeDOM object into an actual object. 
		/// This returns an instance of the class referred to by the 
		/// codeObject parameter.
		/// </summary>
		/// <param name="manager">An element that handles serialization.</param>
		/// <param name="codeObject">The CodeDOM object to deserialize.</param>
		/// <returns>A collection that contains the deserialized objects.</returns>
		public override object Deserialize(IDesignerSerializationManager manager, object codeObject) 
		{
			// Get a suitable serializer for the containing class.
			//
			CodeDomSerializer baseSerializer = (CodeDomSerializer)manager.GetSerializer(typeof(UltraDockManager).BaseType, typeof(CodeDomSerializer));

			// The base class's serializer does the actual CodeDOM work; this class only adds steps
			// before and after it.
			object returnedObject = baseSerializer.Deserialize(manager, codeObject);

			// The manager is initialized only after the whole form has been deserialized, so other
			// components it refers to exist by then.
			// Each call keeps its own manager and attaches its own handler, which detaches itself.
			UltraDockManager deserializedManager = returnedObject as UltraDockManager;
			EventHandler completeHandler = null;
			completeHandler = delegate(object sender, EventArgs e)
			{
				dockManager = deserializedManager;
				OnSerializerDeserializationComplete(sender, e);
				manager.SerializationComplete -= completeHandler;
			};
			manager.SerializationComplete += completeHandler;

			// The manager is also kept in a field; the completion handler sets it again for each
			// manager before initializing it.
			dockManager = returnedObject as UltraDockManager;

			return returnedObject;
		}

		private void OnSerializerDeserializationComplete(object sender, System.EventArgs e)
		{
			IDesignerSerializationManager mgr = sender as IDesignerSerializationManager;

			// The value is null when the deserialized object was not an UltraDockManager, in which
			// case only the handler is detached.
			if (dockManager != null)
			{
				dockManager.InitializeComponent();
			}

			// Each Deserialize call attaches its own handler that detaches itself, so this runs once per call.
			mgr.SerializationComplete -= new EventHandler(OnSerializerDeserializationComplete);
		}

		/// <summary>
		/// Builds an indented text dump of the dock area tree; each level adds three spaces.
		/// </summary>
		private string OutputDockAreaTree(DockAreasCollection dockAreas)
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();

			sb.Append("Dockable Pane Tree:\r\n");

			DockAreaPane pane;
			for (DockAreaPaneEnumerator enumerator = dockAreas.GetEnumerator(); enumerator.MoveNext(); )
			{
				pane = enumerator.Current;
				AddChildPanes(pane, sb, 1);
			}

			return sb.ToString();
		}

		/// <summary>
		/// Recurses through group panes; a pane that is not a group ends the branch after its own
		/// line.
		/// </summary>
		private void AddChildPanes(DockablePaneBase parent, System.Text.StringBuilder sb, int level)
		{
			sb.Append(' ', level * 3);
			sb.Append(parent.ToString());
			sb.Append(System.Environment.NewLine);

			DockableGroupPane group = parent as DockableGroupPane;
			if (group == null)
				return;

			DockablePaneBase child;
			for (DockablePaneBaseEnumerator enumerator = group.Panes.GetEnumerator(); enumerator.MoveNext(); )
			{
				child = enumerator.Current;
				AddChildPanes(child, sb, level + 1);
			}
		}

		private string OutputControlTree(System.Windows.Forms.Control root)
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();

			sb.Append("Control Tree:\r\n");

			AddChildControls(root, sb, 1);

			return sb.ToString();
		}

		/// <summary>
		/// The null check comes after parent.ToString(), so a null parent throws before reaching
		/// it.
		/// </summary>
		private void AddChildControls(System.Windows.Forms.Control parent, System.Text.StringBuilder sb, int level)
		{
			sb.Append(' ', level * 3);
			sb.Append(parent.ToString());

			if (parent != null)
			{
				sb.Append(" - ");
				sb.Append(parent.Dock.ToString());
			}
			
			sb.Append(System.Environment.NewLine);

			foreach (System.Windows.Forms.Control child in parent.Controls)
			{
				AddChildControls(child, sb, level + 1);
			}
		}
		
		/// <summary>
		/// Serializes the specified object and returns an expression.
		/// </summary>
		/// <param name="manager">The designer serialization manager to use.</param>
		/// <param name="value">The object to serialize</param>
		/// <returns>An expression which identifies the serialized object</returns>
		public override object Serialize(IDesignerSerializationManager manager, object value) 
		{
			// Get a suitable serializer for the containing class.
			//
			CodeDomSerializer baseSerializer = (CodeDomSerializer)manager.GetSerializer(typeof(UltraDockManager).BaseType, typeof(CodeDomSerializer));

			UltraDockManager dockManager = value as UltraDockManager;
			if (dockManager != null)
			{
				// Unreferenced dock areas are pruned first so they are not written to the
				// generated code.
				dockManager.RemoveUnreferencedDockAreas();
				// The flag is set only while the base serializer runs; an exception from Serialize
				// leaves it set to true.
				dockManager.IsSerializing = true;
			}

			// This handler only unsubscribes itself and has no other effect.
			manager.SerializationComplete += new EventHandler(OnSerializerSerializationComplete);
						
			object returnedObject = baseSerializer.Serialize(manager, value);

			if (dockManager != null)
				dockManager.IsSerializing = false;

			return returnedObject;
		}

		private void OnSerializerSerializationComplete(object sender, System.EventArgs e)
		{
			((IDesignerSerializationManager)sender).SerializationComplete -= new EventHandler(OnSerializerSerializationComplete);
		}
		
		#region Constructor

		/// <summary>
		/// Initializes a new instance of the <see cref="DockManagerSerializer"/> class.
		/// </summary>
		public DockManagerSerializer()
		{
		}

		#endregion Constructor

		// members
		//
		private UltraDockManager	dockManager = null;
	}

	#endregion DockManagerSerializer Class
}
