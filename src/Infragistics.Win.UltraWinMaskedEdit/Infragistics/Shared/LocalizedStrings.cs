using System;
using System.ComponentModel;
using System.Globalization;

namespace Infragistics.Shared
{
	using Infragistics.Win.UltraWinMaskedEdit;
	
	#region SR Class

	/// <summary>
	/// Abstracts some basic resources functionality 
	/// </summary>
	internal sealed class SR
	{
		private System.Resources.ResourceManager resources = null;

		private static SR loader = null;

		#region Construction

		#region Constructor-Private
		/// <summary>
		/// The base name must match the embedded resource name exactly, or every lookup returns
		/// null.
		/// </summary>
		private SR() 
		{
			String name = "Infragistics.Win.UltraWinMaskedEdit.strings";			

			this.resources = new System.Resources.ResourceManager(name, GetType().Assembly );
		}
		#endregion //Constructor-Private

		#endregion //Construction

		#region GetLoader

		#region GetLoader
		/// <summary>
		/// Double-checked lock on the SR type object. The inner recheck stops two threads from each
		/// creating a loader. The field is not volatile.
		/// </summary>
		private static SR GetLoader()
		{
			if( loader == null )
			{
				System.Type type = typeof(Infragistics.Shared.SR);

				System.Threading.Monitor.Enter(type);

				try 
				{
					if( loader == null )
						loader = new SR();					
				}
				finally
				{
					System.Threading.Monitor.Exit(type);
				}
			}

			return loader;
		}
		#endregion //GetLoader

		#endregion //GetLoader

		#region Customizable GetString Methods
		
		#region GetString
		/// <summary>
		/// Retrieves a localized string from the resource assemblies embedded resource file
		/// specified by the ResourceBaseName constant
		/// </summary>
		/// <Param name="name">The key to use when retrieving the resource</Param>
		/// <returns>The requested resource string or null if the resource could not be retrievd using the specified name</returns>
		/// <seealso cref="GetUncustomizedString"/>
		public static string GetString( string name )
		{
			return GetString( (System.Globalization.CultureInfo)null, name );
		}

		/// <summary>
		/// Retrieves a localized string from the resource assemblies embedded resource file
		/// specified by the ResourceBaseName constant
		/// </summary>
		/// <param name="name">The key to use when retrieving the resource</param>
		/// <param name="args">The arguments to pass to the String.Format() method used to build the output resulting string.  Care must be exercised when calling this overload since String.Format does not allow for a variable length array to be passed as the argument array</param>
		/// <returns>The requested resource string or null if the resource could not be retrievd using the specified name</returns>
		/// <seealso cref="GetUncustomizedString"/>
		public static string GetString( string name, params object [] args )
		{
			return GetString( null, name, args );
		}

		/// <summary>
		/// Retrieves a localized string from the resource assemblies embedded resource file specified by the ResourceBaseName constant
		/// </summary>
		/// <param name="culture">The culture to use in retrieving the resource</param>
		/// <param name="name">The key to use when retrieving the resource</param>
		/// <returns>The requested resource string or null if the resource could not be retrievd using the specified name</returns>
		/// <seealso cref="GetUncustomizedString"/>
		public static string GetString( System.Globalization.CultureInfo culture, string name )
		{
			return GetString( culture, name, null );
		}

		/// <summary>
		/// Retrieves a localized string from the resource assemblies embedded resource file specified by the ResourceBaseName constant
		/// </summary>
		/// <param name="culture">The culture to use in retrieving the resource</param>
		/// <param name="name">The key to use when retrieving the resource</param>
		/// <param name="args">The arguments to pass to the String.Format() method used to build the output resulting string.  Care must be exercised when calling this overload since String.Format does not allow for a variable length array to be passed as the argument array</param>
		/// <returns>The requested resource string or null if the resource could not be retrievd using the specified name</returns>
		/// <seealso cref="GetUncustomizedString"/>
		public static string GetString( System.Globalization.CultureInfo culture, string name, params object [] args )
		{
			return GetStringHelper( true, culture, name, args );
		}

		private static string GetStringHelper( bool allowCustomizedStrings, System.Globalization.CultureInfo culture, string name, params object [] args )
		{
			string val = null;

			// Look up the string in the customized resource string table
			//
			if ( allowCustomizedStrings )
				val = ResourceCustomizerLocator.Customizer.GetCustomizedString(name);

			// If this string is not customized get the one from the resource manager
			//
			if ( null == val )
			{
				// Customized strings take precedence. The resource manager is consulted only when
				// no customized value exists.
				SR loader = GetLoader();
				
				if ( loader == null )
					return null;

				// A null culture makes the resource manager use the current UI culture.
				val = loader.resources.GetString( name, culture );
			}

			// Formatting runs only when arguments are given, so strings with braces pass through
			// unchanged otherwise. Example: "{0} chars" with args {5} becomes "5 chars".
			if ( args != null && args.Length > 0 )
			{
				// If there are arguments passed in then format the string w/ the given args
				val = string.Format( null, val, args );
			}

			return val;
		}
		#endregion //GetString

		#endregion //Customizable GetString Methods

		#region Uncustomizable GetString Methods

		#region GetUncustomizedString
		
		/// <summary>
		/// Retrieves the uncustomzied resource string associated with the specified key.
		/// </summary>
		/// <param name="name">The key to use when retrieving the resource</param>
		/// <returns>The requested uncustomzied resource string or null if the resource could not be retrievd using the specified name</returns>
		public static string GetUncustomizedString( string name )
		{
			return GetUncustomizedString( (System.Globalization.CultureInfo)null, name );
		}

		/// <summary>
		/// Retrieves the uncustomzied resource string associated with the specified key.
		/// </summary>
		/// <param name="name">The key to use when retrieving the resource</param>
		/// <param name="args">The arguments to pass to the String.Format() method used to build the output resulting string.  Care must be exercised when calling this overload since String.Format does not allow for a variable length array to be passed as the argument array</param>
		/// <returns>The requested uncustomzied resource string or null if the resource could not be retrievd using the specified name</returns>
		public static string GetUncustomizedString( string name, params object [] args )
		{
			return GetUncustomizedString( null, name, args );
		}

		/// <summary>
		/// Retrieves the uncustomzied resource string associated with the specified key.
		/// </summary>
		/// <param name="culture">The culture to use in retrieving the resource</param>
		/// <param name="name">The key to use when retrieving the resource</param>
		/// <returns>The requested uncustomzied resource string or null if the resource could not be retrievd using the specified name</returns>
		public static string GetUncustomizedString( System.Globalization.CultureInfo culture, string name )
		{
			return GetUncustomizedString( culture, name, null );
		}

		/// <summary>
		/// Retrieves a localized string from the resource assemblies embedded resource file specified by the ResourceBaseName constant
		/// </summary>
		/// <param name="culture">The culture to use in retrieving the resource</param>
		/// <param name="name">The key to use when retrieving the resource</param>
		/// <param name="args">The arguments to pass to the String.Format() method used to build the output resulting string.  Care must be exercised when calling this overload since String.Format does not allow for a variable length array to be passed as the argument array</param>
		/// <returns>The requested uncustomzied resource string or null if the resource could not be retrievd using the specified name</returns>
		public static string GetUncustomizedString( System.Globalization.CultureInfo culture, string name,  params object [] args )
		{
			return GetStringHelper( false, culture, name, args );
		}
		#endregion //GetUncustomizedString

		#region GetObject
		/// <summary>
		/// Retrieves a resource object associated with the specified key.
		/// </summary>
		/// <param name="name">The key to use when retrieving the resource</param>
		/// <returns>The requested resource object or null if the resource could not be retrievd using the specified name</returns>
		public static object GetObject( string name )
		{
			return GetObject( null, name );
		}

		/// <summary>
		/// Retrieves a resource object associated with the specified key.
		/// </summary>
		/// <param name="name">The key to use when retrieving the resource</param>
		/// <param name="culture">The culture to use in retrieving the resource</param>
		/// <returns>The requested resource object or null if the resource could not be retrievd using the specified name</returns>
		public static object GetObject( System.Globalization.CultureInfo culture, string name )
		{
			// Objects skip the customizer entirely and always come from the embedded resources.
			SR loader = GetLoader();

			if ( loader == null )
				return null;

			return loader.resources.GetObject( name, culture );
		}

		#endregion //GetObject

		#endregion Uncustomizable GetString Methods
	} // SR

	#endregion //SR Class

	#region LocalizedCategoryAttribute

	/// <summary>
	/// Localizer for CategoryAttribute
	/// </summary>
	[AttributeUsage(System.AttributeTargets.All)]
	internal sealed class LocalizedCategoryAttribute : System.ComponentModel.CategoryAttribute
	{
		/// <summary>
		/// The string passed in is a resource key. The base class calls GetLocalizedString when the
		/// category is first needed.
		/// </summary>
		public LocalizedCategoryAttribute(string category) : base(category) {}
		protected override string GetLocalizedString(string value)
		{
            return SR.GetUncustomizedString(value);
		}
	} 
	#endregion //LocalizedCategoryAttribute

	#region LocalizedDescriptionAttribute

	/// <summary>
	/// Resolves the description key lazily on the first read and caches the result in
	/// DescriptionValue.
	/// </summary>
	[AttributeUsage(System.AttributeTargets.All)]
	internal sealed class LocalizedDescriptionAttribute : DescriptionAttribute
	{
		private bool loaded = false;

		public LocalizedDescriptionAttribute (string description) : base(description) 
		{ 
		}

		public override string Description
		{
			get
			{
				// The flag is set before the lookup, so the lookup runs only once even if it
				// returns null.
				if (!this.loaded) 
				{
					this.loaded = true;
                    DescriptionValue = SR.GetUncustomizedString(base.Description);
				}

				return base.Description;
			}
		}
	}

	#endregion //LocalizedDescriptionAttribute

	#region LocalizedUltraPropertyPageAttribute

	/// <summary>
	/// Attribute that specifies localized version of the UltraPropertyPage design
	/// time attribute.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class, AllowMultiple = true)]
	internal sealed class LocalizedUltraPropertyPageAttribute : UltraPropertyPageAttribute
	{
		#region UltraPropertyPageAttribute
		
		/// <summary>
		/// Constructor for an UltraPropertyPage Attribute.
		/// </summary>
		/// <param name="tabCaption">Caption for this property page tab.</param>
		/// <param name="ultraPropControlType">Type that implements the IUltraPropertyPage interface</param>
		public LocalizedUltraPropertyPageAttribute( string tabCaption, Type ultraPropControlType )
			: base (tabCaption, ultraPropControlType)
		{  }
		#endregion //UltraPropertyPageAttribute
		
		#region UltraPropertyPageAttribute2

		/// <summary>
		/// Constructor for an UltraPropertyPage Attribute.
		/// </summary>
		/// <param name="tabCaption">Caption for this property page tab.</param>
		/// <param name="ultraPropControlType">Name of the type that implements the IUltraPropertyPage interface</param>
		public LocalizedUltraPropertyPageAttribute( string tabCaption, string ultraPropControlType )
			: base (tabCaption, ultraPropControlType)
		{  }
		#endregion //UltraPropertyPageAttribute2

		#region TabCaption //LocalizedTabCaption
		/// <summary>
		/// The stored caption is treated as a resource key and resolved on every read.
		/// </summary>
		public override string TabCaption
		{
			get
			{
				// return resolved string, use non-customizable version. This way customizing a
				// property page tab caption will require much less effort especially for people
				// who don't have their windows set to English.
				//
				return SR.GetUncustomizedString( base.TabCaption );
			}
		}
		#endregion //TabCaption //LocalizedTabCaption
	} 

	#endregion //LocalizedUltraPropertyPageAttribute
}
