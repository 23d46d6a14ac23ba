#region Using directives

using System;
using System.Text;
using System.Windows.Forms;
using System.Resources;
using System.Globalization;
using System.Reflection;
using System.ComponentModel;
using System.Runtime.Versioning;

#endregion Using directives

namespace Infragistics.Shared
{
	internal sealed class SR
	{
		#region Private Members

		private ResourceManager	resources = null;
		/// <summary>
		/// Created lazily by GetLoader and kept for the life of the AppDomain.
		/// </summary>
		private static SR loader = null;

		private SR() 
		{
			// This must match the base name of the .resources embedded in this assembly. Otherwise
			// ResourceManager lookups throw MissingManifestResourceException.
			string resourceName = "Infragistics.Win.UltraWinEditors.strings";
			resources = new ResourceManager( resourceName, Assembly.GetExecutingAssembly());
		}

		#endregion Private Members	

		#region Public Members

		#region GetLoader
		/// <summary>
		/// Static method to retrieve the static loader instance.
		/// </summary>
		/// <returns>The existing loader instance.</returns>
		private static SR GetLoader()
		{
			// Double-checked creation: the outer test skips the lock once the loader exists. The
			// inner test stops two racing threads from both building a ResourceManager.
			if (loader == null)
			{
				lock (typeof(SR))
				{
					if (loader == null)
						loader = new SR();
				}
			}

			return loader;
		}

		#endregion GetLoader	
	
		#region GetString

		/// <summary>
		/// Returns the localized string value for the specified key from the associated Resource Manager.
		/// </summary>
		/// <param name="name">Key in the resource file in Resource Manager.</param>
		/// <returns>String for the key in current locale, null if the SR object failed to load.</returns>
		public static string GetString(string name)
		{
			// A null culture defers to the current UI culture inside ResourceManager.
			return GetString(null, name );					
		}

		/// <summary>
		/// Returns the localized string value for the specified key from the associated Resource Manager in the current culture
		/// using the specified formatting arguments.
		/// </summary>
		/// <param name="name">Key in the resource file in Resource Manager.</param>
		/// <param name="args">Optional formatting arguments.</param>
		/// <returns>String for the key in current locale, null if the SR object failed to load.</returns>
		public static string GetString(string name, params object[] args)
		{
			// Args are forwarded as the params array, so a single array argument is spread into
			// format arguments.
			return GetString(null, name, args );
		}
		
		/// <summary>
		/// Returns the localized string value for the specified key from the associated Resource Manager in the given culture.
		/// </summary>
		/// <param name="culture">Culture for which resource is being localized.</param>
		/// <param name="name">Key in the resource file in Resource Manager.</param>
		/// <returns>String for the key in the given culture locale, null if the SR object failed to load.</returns>
		public static string GetString(CultureInfo culture, string name)
		{
			// Null args means no string.Format pass, so the resource text is returned as stored.
			return GetString( culture, name, null );
		}
		
		/// <summary>
		/// Returns the localized string value for the specified key from the associated Resource Manager in the given culture
		/// using the specified formatting arguments.
		/// </summary>
		/// <param name="culture">Culture for which resource is being localized.</param>
		/// <param name="name">Key in the resource file in Resource Manager.</param>
		/// <param name="args">Optional formatting arguments.</param>
		/// <returns>String for the key in the given culture locale, null if the SR object failed to load.</returns>
		public static string GetString(CultureInfo culture, string name, params object[] args)
		{
			// Public string lookups always allow customized strings.
			return GetStringHelper( true, culture, name, args );
		}

		private static string GetStringHelper(bool allowCustomizedStrings, CultureInfo culture, string name, params object[] args)
		{
			string retValue = null;

			// Customized strings take precedence over the assembly resources; the
			// GetUncustomizedString overloads pass false here and never consult the customizer.
			if (allowCustomizedStrings)
				retValue = ResourceCustomizerLocator.Customizer.GetCustomizedString(name);

			if ( null == retValue )
			{
				SR loader = GetLoader();

				if (loader == null)
					return null;

				// A null culture makes ResourceManager use the current UI culture.
				retValue = loader.resources.GetString(name, culture);
			}

			// Formatting runs only when arguments are supplied, so a resource read without args
			// keeps any braces literally. Example: "Count = {0}" with args { 3 } gives "Count =
			// 3". A null provider formats with the current culture. A null retValue with args
			// makes string.Format throw ArgumentNullException.
			if( args != null && args.Length > 0 )
				retValue = string.Format(null, retValue, args);
		
			return retValue;
		}

		/// <summary>
		/// Returns the uncustomized localized string value for the specified key from the associated Resource Manager the current culture.
		/// </summary>
		/// <param name="name">Key in the resource file in Resource Manager.</param>
		/// <returns>The localized string value for the specified key.</returns>
		public static string GetUncustomizedString(string name)
		{
			return GetUncustomizedString(null, name);
		}

		/// <summary>
		/// Returns the uncustomized localized string value for the specified key from the associated Resource Manager the current culture 
		/// using the specified formatting arguments.
		/// </summary>
		/// <param name="name">Key in the resource file in Resource Manager.</param>
		/// <param name="args">Optional formatting arguments.</param>
		/// <returns>The formatted localized string value for the specified key.</returns>
		public static string GetUncustomizedString(string name, params object[] args)
		{
			return GetUncustomizedString(null, name, args);
		}
		
		/// <summary>
		/// Returns the uncustomized localized string value for the specified key from the associated Resource Manager in the given culture.
		/// </summary>
		/// <param name="culture">Culture for which resource is being localized.</param>
		/// <param name="name">Key in the resource file in Resource Manager.</param>
		/// <returns>The localized string value for the specified key.</returns>
		public static string GetUncustomizedString(CultureInfo culture, string name)
		{
			return GetUncustomizedString(culture, name, null);
		}
		
		/// <summary>
		/// Returns the uncustomized localized string value for the specified key from the associated Resource Manager in the given culture
		/// using the specified formatting arguments.
		/// </summary>
		/// <param name="culture">Culture for which resource is being localized.</param>
		/// <param name="name">Key in the resource file in Resource Manager.</param>
		/// <param name="args">Optional formatting arguments.</param>
		/// <returns>The formatted localized string value for the specified key.</returns>
		public static string GetUncustomizedString(CultureInfo culture, string name, params object[] args)
		{
			// Same path as GetString but with the customizer skipped.
			return GetStringHelper( false, culture, name, args );
		}
	
		#endregion GetString

		#region GetObject
		/// <summary>
		/// Returns the localized object value for the specified key from the associated Resource Manager.
		/// </summary>
		/// <param name="name">Key in the resource file in Resource Manager.</param>
		/// <returns>String for the key in current locale, null if the SR object failed to load.</returns>
		public static object GetObject(string name)
		{
			return GetObject(null, name);
		}
		
		/// <summary>
		/// Returns the localized object value for the specified key from the associated Resource Manager in the given culture.
		/// </summary>
		/// <param name="culture">Culture for which resource is being localized.</param>
		/// <param name="name">Key in the resource file in Resource Manager.</param>
		/// <returns>String for the key in the given culture locale, null if the SR object failed to load.</returns>
		public static object GetObject(CultureInfo culture, string name)
		{	
			SR loader = GetLoader();

			if(loader == null)
				return null;

			// Object lookups bypass the customizer entirely; only strings can be customized.
			return loader.resources.GetObject(name, culture);	
		}
		#endregion GetObject

		#endregion Public Members
	}

	/// <summary>
	/// Override the version of the CategoryAttribute that's defined in System.ComponentModel so we can perform some localization
	/// in it.
	/// </summary>
    [AttributeUsage(AttributeTargets.All)]
	internal sealed class LocalizedCategoryAttribute : CategoryAttribute
	{
		public LocalizedCategoryAttribute(string category) : base(category)
		{
		}

		protected override string GetLocalizedString(string value)
		{
			// Category names are resolved without the customizer, so they always come from the
			// assembly resources for the current UI culture.
			return Shared.SR.GetUncustomizedString(null, value);
		}
	}

	/// <summary>
	/// Override the version of the DescriptionAttribute that's defined in System.ComponentModel so we can perform some localization
	/// in it.
	/// </summary>
    [AttributeUsage(AttributeTargets.All)]
	internal sealed class LocalizedDescriptionAttribute : DescriptionAttribute
	{
		bool loaded = false;

		public LocalizedDescriptionAttribute(string description) : base(description)
		{
		}

		public override string Description
		{
			get 
			{
				// The first read swaps DescriptionValue from the resource key to its localized
				// text. Later reads return the cached value, and the key is not looked up again. A
				// key with no resource entry leaves a null description.
				if (!loaded)
				{
					loaded = true;
					// we want to use the uncustomized description so that the docgenerator
					// creates documentation using the description set in code
                    DescriptionValue = Shared.SR.GetUncustomizedString(null, base.Description);
				}

				return base.Description; 
			}
		}
	}
}
