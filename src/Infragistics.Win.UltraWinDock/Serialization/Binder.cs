using System;

using Infragistics.Win.UltraWinDock;
using Infragistics.Win.Serialization;

namespace Infragistics.Win.UltraWinDock.Serialization
{
	/// <summary>
	/// Binder class for UltraWinDock. Converts any abstract types to their concrete types.
	/// </summary>
	public class Binder : Infragistics.Win.Serialization.Binder
	{
		/// <summary>
		/// Creates a type from the assembly or namespace passed to the type converter.
		/// </summary>
		public override Type BindToType(string assemblyName, string typeName)
		{
			// don't convert if type is not infragistics ultrawindock type.
			if (assemblyName == null || !assemblyName.StartsWith("Infragistics.Win.UltraWinDock"))
				return base.BindToType(assemblyName, typeName);

			// Any assembly name with the dock prefix is rebound to the loaded assembly that
			// defines UltraDockManager.
			Type result  = null;

			// Fill in the type.
			try
			{
				assemblyName = typeof(UltraDockManager).Assembly.FullName;
			}
			catch
			{
				assemblyName = "Infragistics.Win.UltraWinDock.v3.1";
			}

			result = Type.GetType(string.Format("{0}, {1}", typeName, assemblyName));

			// If the type is not found, the base receives the rewritten assembly name, not the
			// saved one.
			if (result == null)
				return base.BindToType(assemblyName, typeName);

			return result;
		}
	}
}
