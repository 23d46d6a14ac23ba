using System;

namespace Infragistics.Win.UltraWinListBar.Serialization
{
	/// <summary>
	/// ISerializable Binder Class - for 3.1 version.
	/// When types are serialized, their assembly version will be written to the stream.  When deserializing a type, the binder will bind to the type with the same version and classname
	/// as the serialized stream.  This binder will bind this version type to the type found in the current executing assembly.  This allows backwards compatibility for types that have
	/// been fully ported to the current version from a previous version.  Note, though, that New types and types that were added to previous versions of assemblies will get bound using
	/// the default binder.
	/// </summary>
	public class Binder : Infragistics.Win.Serialization.Binder
	{
		/// <summary>
		/// Only names starting with the UltraWinListBar assembly prefix are redirected; any other
		/// or null name goes to the base binder unchanged.
		/// </summary>
		public override Type BindToType(string assemblyName, string typeName)
		{
			if (	assemblyName == null ||
				!assemblyName.StartsWith( "Infragistics.Win.UltraWinListBar" ) )
				return base.BindToType(assemblyName, typeName);

			Type sharedType = null;

			try
			{
				// Rebinds to whatever assembly version is loaded now, so a stream written by
				// another version still resolves to the current types.
				assemblyName = typeof( UltraListBar ).Assembly.FullName;
			}
			catch
			{
				//if for any reason we can't bind the assemblyName for assembly
				//related to the current execution point, bind the name to the
				//shared type we found.
				//
				assemblyName = "Infragistics.Win.UltraWinListBar.v3.1";
			}
			//bind the assembly name passed into the constructor
			//to the found/overridden shared type.
			sharedType = System.Type.GetType(string.Format("{0}, {1}", typeName, assemblyName));

			// If the rebuilt name does not resolve, the base binder gets a second try with the
			// rewritten assembly name.
			if( sharedType == null )
			{
				return base.BindToType(assemblyName, typeName);
			}

			return sharedType;
		}
	}
} // Infragistics.Win.UltraWinListBar.Serialization
