/*
 * Watches a fixed list of periods and re-raises any period's OnDataChanged as OnPeriodsChanged,
 * with that period as sender. Handlers are attached in the constructor and detached in the
 * finalizer.
 */
using System;

namespace BRAROZO.SME.Period.Reworked
{
	public class PeriodMonitor
	{
		// Event
		public event PeriodsChanged OnPeriodsChanged;

		private cSMEBindingList _Periods;
		public cSMEBindingList Periods 
		{
			get { return _Periods; }
		}

		public PeriodMonitor(cSMEBindingList periods) 
		{
			if(periods == null || periods.Count == 0) throw new ApplicationException("periods == (null || 0)");
			_Periods = periods;
			// Every item must be a cPeriod, and periods added to the list later are not watched.
			foreach(cPeriod period in _Periods) 
				period.OnDataChanged += new cPeriod.DataChanged(MonitoredPeriod_OnDataChanged);
		}

		public void MonitoredPeriod_OnDataChanged(object sender) 
		{
			if(this.OnPeriodsChanged != null) this.OnPeriodsChanged(sender);
		}

		~PeriodMonitor() 
		{
			if(_Periods == null) return;
			foreach(cPeriod period in _Periods) 
				period.OnDataChanged -= new cPeriod.DataChanged(MonitoredPeriod_OnDataChanged);
		}


		// Delegates
		public delegate void PeriodsChanged(object sender);
	}
}
