using System;
using Infragistics.Win;
using Infragistics.Win.UltraWinExplorerBar;
using Infragistics.Win.Serialization;
using Infragistics.Win.UltraWinExplorerBar.Serialization;


namespace Infragistics.Win.UltraWinExplorerBar.Serialization
{
	/// <summary>
	/// Serialization Binder that ensures that the version being deserialized will be instantiated in
	/// the proper version.
	/// </summary>
	public class Binder : Infragistics.Win.Serialization.Binder
	{

		/// <summary>
		/// Loads the specified type from the assembly that matches the specified name.
		/// </summary>
		/// <param name="assemblyName">Name of the assembly.</param>
		/// <param name="typeName">Type of the name.</param>
		/// <returns>A Type.</returns>
		public override Type BindToType( string assemblyName,  string typeName )
		{
			// A prefix match catches any recorded version of this library, so layouts saved under
			// an earlier version still resolve.
			if ( 
				assemblyName != null && 
			    assemblyName.StartsWith("Infragistics.Win.UltraWinExplorerBar"))			{

				Type type = null;
				try
				{ 
					// substitute the version being utilized
					assemblyName = typeof(UltraExplorerBar).Assembly.FullName;
				}
				catch ( System.Security.SecurityException )
				{ 
					// Probably running in Medium Trust and not allowed to get the Assembly.FullName
					assemblyName = "Infragistics.Win.UltraWinExplorerBar.v3.1";

				}// end try-catch

				// Yields "TypeName, FullAssemblyName", so the type is looked up in the installed
				// version instead of the recorded one.
				type = Type.GetType( string.Format( "{0}, {1}", typeName, assemblyName ));

				// The general mapping gets the substituted assembly name, not the recorded one.
				if (null == type)
				{
					return base.BindToType( assemblyName, typeName );
				}

				return type;
			}
            else // Infragistics.Win.UltraWinExplorerBar not specified, so let base class handle
            {
                // Types from other assemblies, or with a null assembly name, are never remapped
                // here.
                return base.BindToType(assemblyName, typeName);
            }// end if-else


		} // end BindToType method

	} // end Binder class


} // end Infragistics.Win.UltraWinExplorerBar.Serialization namespace
