/*
 * A typed list built on CollectionBase whose items are themselves CentralFiles instances. Each
 * member forwards to the inner List, and Path is a separate stored string that the list operations
 * never read.
 */
using System;

using System.Collections;


namespace BRAROZO.SME.Licensing
{

	public class CentralFiles: System.Collections.CollectionBase
	{
		/// <summary>
		/// Path starts as an empty string rather than null.
		/// </summary>
		private string pPath = "";
		public string Path {
			get { return pPath; }
			set { pPath = value; }
		}

		public CentralFiles this[int index]
		{
			get
			{
				return ((CentralFiles)List[index]);
			}
			set
			{
				List[index] = value;
			}
		}

		public int Add(CentralFiles value)
		{
			return(List.Add(value));
		}

		public int IndexOf(CentralFiles value)
		{
			return(List.IndexOf(value));
		}

		public void Insert(int index, CentralFiles value)
		{
			List.Insert(index,value);
		}

		public void Remove(CentralFiles value)
		{
			List.Remove(value);
		}

		public bool Contains(CentralFiles value)
		{
			return(List.Contains(value));
		}
	}
}
