/*
 * Holds the base name of the assembly's string resources as a constant.
 */
using System.Runtime.CompilerServices;
namespace Infragistics.Win.UltraWinChart {
	internal class AssemblyRef {
		public AssemblyRef() {}
		public const string BaseResourceName = "Infragistics.Win.UltraWinChart.Strings";
	}
}
