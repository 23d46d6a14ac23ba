/*
 * Supplies the Crystal Reports nominal control accounts report in two parts.
 * NominalControlAccounts is a ReportClass tied to the embedded "NominalControlAccounts.rpt"
 * resource; it exposes that report's first five sections and first two parameter fields by
 * position. CachedNominalControlAccounts implements ICachedReport: each CreateReport call builds a
 * new report instance, and its caching properties return fixed values and ignore any assignment.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using CrystalDecisions.Shared;
using CrystalDecisions.CrystalReports.Engine;

namespace BRAROZO.SME.Codes.UI.Win
{
	[ToolboxBitmap(typeof(ExportOptions), "report.bmp")]
	public class CachedNominalControlAccounts : System.ComponentModel.Component, CrystalDecisions.ReportSource.ICachedReport
	{
		public CachedNominalControlAccounts()
		{
		}

		/// <summary>
		/// The setter discards assignments, so this property always reports true.
		/// </summary>
		public virtual bool IsCacheable
		{
			get
			{
				return true;
			}
			set
			{
			}
		}

		public virtual bool ShareDBLogonInfo
		{
			get
			{
				return false;
			}
			set
			{
			}
		}

		/// <summary>
		/// Fixed to the library's default timeout, and assignments are ignored.
		/// </summary>
		public virtual System.TimeSpan CacheTimeOut
		{
			get
			{
				return CrystalDecisions.ReportSource.CachedReportConstants.DEFAULT_TIMEOUT;
			}
			set
			{
			}

		}

		/// <summary>
		/// Each call creates a new report and gives it this component's Site.
		/// </summary>
		public virtual CrystalDecisions.CrystalReports.Engine.ReportDocument CreateReport()
		{
			NominalControlAccounts rpt = new NominalControlAccounts();
			rpt.Site = this.Site;
			return rpt;
		}
		public virtual string GetCustomizedCacheKey(RequestContext request)
        {
                string key = null;
				// Returning null means we do not want to cache them.

                return key;
        }

	}

	public class NominalControlAccounts : ReportClass
	{
		public NominalControlAccounts()
		{
		}


		/// <summary>
		/// The setter ignores assignments, so the resource name stays fixed.
		/// </summary>
		public override string ResourceName
		{
			get
			{
				return "NominalControlAccounts.rpt";
			}
			set
			{
				// do nothing
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Section Section1
		{
			get
			{
				return ReportDefinition.Sections[0];
			}
		}
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Section Section2
		{
			get
			{
				return ReportDefinition.Sections[1];
			}
		}
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Section Section3
		{
			get
			{
				return ReportDefinition.Sections[2];
			}
		}
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Section Section4
		{
			get
			{
				return ReportDefinition.Sections[3];
			}
		}
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Section Section5
		{
			get
			{
				return ReportDefinition.Sections[4];
			}
		}


		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public IParameterField Parameter_pfCompanyName
		{
			// Parameters are read by index, so reordering them in the report would change which
			// field each property returns.
			get
			{
				return this.DataDefinition.ParameterFields[0];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public IParameterField Parameter_pfPrintDate
		{
			get
			{
				return this.DataDefinition.ParameterFields[1];
			}
		}
	}
}
