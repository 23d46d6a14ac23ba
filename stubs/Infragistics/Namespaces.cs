// Stand-in for the Infragistics namespaces the own code only imports (Infragistics WinForms controls): none of their types
// is used, so each holds nothing but a marker that makes the namespace known to the compilers.
namespace Infragistics.Shared { internal static class NamespaceMarker { } }
