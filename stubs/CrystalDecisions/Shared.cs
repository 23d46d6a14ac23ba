// Stand-in for CrystalDecisions.Shared (Crystal Reports runtime): the logon, print-option and
// parameter types the own code names. No layout engine stands behind them.
using System;

namespace CrystalDecisions.Shared
{
	/// <summary>Type named by the report wrappers' parameter properties.</summary>
	public interface IParameterField
	{
	}

	/// <summary>Named only in the wrappers' ToolboxBitmap attributes.</summary>
	public class ExportOptions
	{
	}

	/// <summary>Request passed to ICachedReport.GetCustomizedCacheKey.</summary>
	public class RequestContext
	{
	}

	/// <summary>Where a report table reads its data from.</summary>
	public class ConnectionInfo
	{
		public string ServerName { get; set; } = "";
	}

	public class TableLogOnInfo
	{
		public ConnectionInfo ConnectionInfo { get; set; } = new ConnectionInfo();
	}

	/// <summary>Page margins in twips (1/1440 inch).</summary>
	public struct PageMargins
	{
		public int leftMargin;
		public int topMargin;
		public int rightMargin;
		public int bottomMargin;
	}

	public enum SortDirection
	{
		AscendingOrder,
		DescendingOrder
	}

	public enum PaperSize
	{
		DefaultPaperSize,
		PaperA4
	}
}
