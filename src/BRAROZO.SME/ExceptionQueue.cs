using System;
using System.Collections;

namespace BRAROZO.SME
{
	/// <summary>
	/// Raised by an ExceptionQueue for each exception added to it.
	/// </summary>
	public delegate void ExceptionEnqueued(Exception ex);

	/// <summary>
	/// The exceptions a business object has met, oldest first. Objects queue their failures here
	/// instead of throwing them; Message reads the last one.
	/// </summary>
	public class ExceptionQueue
	{
		private ArrayList exceptions = new ArrayList();

		public event ExceptionEnqueued NewException;

		public void Add(Exception ex)
		{
			exceptions.Add(ex);
			if(NewException != null)
				NewException(ex);
		}

		public int Length
		{
			get { return exceptions.Count; }
		}

		public Exception this[int index]
		{
			get { return (Exception)exceptions[index]; }
		}
	}
}
