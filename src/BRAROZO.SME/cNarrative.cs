using System;

namespace BRAROZO.SME
{
	/// <summary>
	/// One narrative note: a title and its body. A note made here is new until it is stored.
	/// </summary>
	public class cNote
	{
		private string title = "";
		private string narrative = "";
		private bool isNew = true;

		public string Title
		{
			get { return title; }
			set { title = value; }
		}

		public string Narrative
		{
			get { return narrative; }
			set { narrative = value; }
		}

		public bool IsNew
		{
			get { return isNew; }
			set { isNew = value; }
		}
	}

	/// <summary>
	/// The narrative notes of a record, with the column and parameter names the narrative
	/// queries use.
	/// </summary>
	public class cNarrative : cSMEBindingList
	{
		public const string Title = "Title";
		public const string Narrative = "Body";
		public const string paramTitle = "psTitle";
		public const string paramNarrative = "psBody";
		public const string paramDateStamp = "pdtDateStamp";

		public cNarrative() : base(typeof(cNote))
		{
		}
	}
}
