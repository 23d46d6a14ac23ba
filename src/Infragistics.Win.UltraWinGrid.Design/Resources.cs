/*
 * Exposes one shared ResourceCustomizer, created once by a static field initializer, through a
 * static property.
 */
using System.Resources;

using Infragistics.Shared;

internal class ResourceCustomizerLocator
{
    internal static readonly ResourceCustomizer Customizer = new ResourceCustomizer();
}

namespace Infragistics.Win.UltraWinGrid.Design
{
	public class Resources
	{		
		/// <summary>
		/// Private, so no instances exist; callers use the static property.
		/// </summary>
		private  Resources()
		{
		}
		
		public static ResourceCustomizer Customizer
		{
			get
			{
				return ResourceCustomizerLocator.Customizer;
			}
		}
	}
}
