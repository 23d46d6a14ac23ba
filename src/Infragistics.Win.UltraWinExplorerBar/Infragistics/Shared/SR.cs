namespace Infragistics.Shared
{
    using System;
	using System.Resources;
	using System.Globalization;
	using System.Threading;

	/// <summary>
	/// SR will manage all of the resource lookups for this particular assembly.
	/// </summary>
	internal sealed class SR
	{
		/// <summary>
		/// Created once in the constructor and shared by all lookups through the single loader
		/// instance.
		/// </summary>
		ResourceManager resources = null;
	    
		/// <summary>
		/// SR constructor which instantiates a ResourceManager.
		/// </summary>
		private SR()
		{
			// We'll use a ResourceManager to retrieve the localized
			// description strings.
			//
			string resourceFileName = "Infragistics.Win.UltraWinExplorerBar.strings";
			// The table is looked up by this base name in this assembly; the culture passed to
			// each lookup selects the localized version.
			resources = new ResourceManager( resourceFileName, GetType().Assembly );
		}

		/// <summary>
		/// Locates and instantiates the SR object.
		/// </summary>
		/// <returns></returns>
		private static SR GetLoader()
		{
			// Double-checked locking on typeof(SR): once the loader exists, callers skip the lock.
			if ( loader == null )
			{
				Type type = typeof( SR );
				System.Threading.Monitor.Enter( type );

				try 
				{
					// Checked again inside the lock, so two threads racing here still create only
					// one instance.
					if ( loader == null )
						loader = new SR();
				}
				finally
				{
					// The lock is released even if the constructor throws, and loader then stays
					// null.
					System.Threading.Monitor.Exit( type );
				}
			}

			return loader;
		}

		/// <summary>
		/// Retrieves the specified localized string.
		/// </summary>
		/// <param name="name">The name of the resource</param>
		/// <returns>The localized string.</returns>
		public static string GetString( string name )
		{
		    // A null culture makes the ResourceManager use the current UI culture.
		    return GetString( null, name );
		}

		/// <summary>
		/// Retrieves the specified localized string.
		/// </summary>
		/// <param name="name">The name of the resource</param>
		/// <param name="args">optional args to be passed to a string.Format method</param>
		/// <returns>The localized string.</returns>
		public static string GetString( string name, params object[] args )
		{
		    return GetString( null, name, args );
		}

		/// <summary>
		/// Retrieves the specified localized string.
		/// </summary>
		/// <param name="culture">The required culture version of the string</param>
        /// <param name="name">The name of the resource</param>
		/// <returns>The localized string.</returns>
		public static string GetString( CultureInfo culture, string name )
		{
			// Null args mean the string is returned without formatting.
			return GetString( culture, name, null );
		}

		/// <summary>
		/// Retrieves the specified localized string.
		/// </summary>
		/// <param name="culture">The required culture version of the string</param>
		/// <param name="name">The name of the resource</param>
		/// <param name="args">optional args to be passed to a string.Format method</param>
		/// <returns>The localized string.</returns>
		public static string GetString( CultureInfo culture, string name, params object[] args )
		{	
			// The customizable path, used for dialog texts and other runtime strings.
			return GetStringHelper( true, culture, name, args );
		}

		/// <summary>
		/// Returns the uncustomized strings from string table.
		/// </summary>
		/// <param name="name">The name of the resource</param>
		/// <returns>The localized string.</returns>
		public static string GetUncustomizedString( string name )
		{
			return GetUncustomizedString( null, name );
		}

		/// <summary>
		/// Returns the uncustomized strings from string table.
		/// </summary>
		/// <param name="name">The name of the resource</param>
		/// <param name="args">optional args to be passed to a string.Format method</param>
		/// <returns>The localized string.</returns>
		public static string GetUncustomizedString( string name, params object[] args )
		{
			return GetUncustomizedString( null, name, args );
		}

		/// <summary>
		/// Returns the uncustomized strings from string table.
		/// </summary>
        /// <param name="culture">The required culture of the resource</param>
		/// <param name="name">The name of the resource</param>
		/// <returns>The localized string.</returns>
		public static string GetUncustomizedString( CultureInfo culture, string name )
		{
			return GetUncustomizedString( culture, name, null );
		}

		/// <summary>
		/// Returns the uncustomized strings from string table.
		/// </summary>
        /// <param name="culture">The required culture of the resource</param>
		/// <param name="name">The name of the resource</param>
		/// <param name="args">optional args to be passed to a string.Format method</param>
		/// <returns>The localized string.</returns>
		public static string GetUncustomizedString( CultureInfo culture, string name, params object[] args )
		{	
			return GetStringHelper( false, culture, name, args );
		}

		/// <summary>
        /// Helper function that takes in whether customization is allowed. The original
        /// GetString method will always allow customization. However certain scenarios
        /// like property descriptions and page captions will never be customized. For
        /// those scenarios the allowCustomizedStrings will be set to false.
        /// </summary>
        /// <param name="allowCustomizedStrings">Customization is allowed only if this flag is true</param>
        /// <param name="culture">The localized culture to use for the resource look up</param>
        /// <param name="name">The name of the string to retrieve</param>
        /// <param name="args">Optional args to be passed in to string.format</param>
        /// <returns></returns>
		private static string GetStringHelper( bool allowCustomizedStrings, CultureInfo culture, string name, params object[] args )
		{		
			string s = null;
			
			// First check if the string has been customized. We are doing the ResourceCustomizer check here so that
			// all methods are supported.
			if ( allowCustomizedStrings )
				s = ResourceCustomizerLocator.Customizer.GetCustomizedString( name ); 
			
			if ( s == null )
			{
			    SR sys = GetLoader();
				if ( sys == null )
				    return null;

				// The ResourceManager returns null for a key that is not in the table.
				s = sys.resources.GetString( name, culture);
			}

			// Formatting happens only when args are non-empty, so text with braces comes back
			// unchanged when there are no args. "{0} items" with 5 becomes "5 items".
			if ( args != null && args.Length > 0 ) 
				s = string.Format( s, args );
	
			return s;
		}

		/// <summary>
		/// Returns the specified object
		/// </summary>
		/// <param name="name">The name of the object to retrieve.</param>
		/// <returns>The retrieved object.</returns>
		public static object GetObject( string name )
		{
			return GetObject( null, name );
		}

		/// <summary>
		/// Returns the specified object
		/// </summary>
		/// <param name="culture">The required culture of the resource</param>
		/// <param name="name">The name of the object to retrieve.</param>
		/// <returns>The retrieved object.</returns>
		public static object GetObject( CultureInfo culture, string name )
		{			
			SR sys = GetLoader();

			if ( sys == null )
				return null;

			// Objects always come from the table; the customizer is never consulted for them.
			return sys.resources.GetObject( name, culture );
		}

		// The one instance of SR for each AppDomain.
		private static SR loader = null;
	}
}
