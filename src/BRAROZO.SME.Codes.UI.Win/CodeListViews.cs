using System;
using System.Collections;
using System.Windows.Forms;

namespace BRAROZO.SME.Codes.UI.Win
{
	/// <summary>
	/// List view of a code list: one row a code, its texts in the columns and the code object in
	/// the row's Tag. The columns are made when the view is built, so callers can size them as
	/// soon as ItemList is set.
	/// </summary>
	public abstract class cCodeListView : System.Windows.Forms.ListView
	{
		private string connectString = "";

		protected cCodeListView(params string[] headers)
		{
			View = View.Details;
			FullRowSelect = true;
			foreach (string header in headers)
				Columns.Add(header);
		}

		public string ConnectionBroker
		{
			get { return connectString; }
			set { connectString = value; }
		}

		protected abstract IList List { get; }

		protected abstract string[] ItemTexts(object item);

		/// <summary>
		/// Replaces every row shown with the rows of ItemList.
		/// </summary>
		public void PopulateList()
		{
			Items.Clear();
			if (List == null)
				return;
			foreach (object item in List)
			{
				ListViewItem listItem = new ListViewItem(ItemTexts(item));
				listItem.Tag = item;
				Items.Add(listItem);
			}
		}
	}

	/// <summary>
	/// Nominal accounts: code and description.
	/// </summary>
	public class cNomCodeListView : cCodeListView
	{
		private cNominalList objList = new cNominalList();

		public cNomCodeListView() : base("Code", "Description") { }

		public cNominalList ItemList
		{
			get { return objList; }
			set { objList = value; PopulateList(); }
		}

		protected override IList List { get { return objList; } }

		protected override string[] ItemTexts(object item)
		{
			cNominalAccount account = (cNominalAccount)item;
			return new string[] { account.AnalysisCode, account.Description };
		}
	}

	/// <summary>
	/// VAT codes: code, description, rate and the four sums.
	/// </summary>
	public class cVatCodeListView : cCodeListView
	{
		private cVatCodeList objList = new cVatCodeList();

		public cVatCodeListView() : base("Code", "Description", "Rate", "Sum Out", "Sum In", "Net Sum Out", "Net Sum In") { }

		public cVatCodeList ItemList
		{
			get { return objList; }
			set { objList = value; PopulateList(); }
		}

		protected override IList List { get { return objList; } }

		protected override string[] ItemTexts(object item)
		{
			cVATCode vat = (cVATCode)item;
			return new string[] { vat.Code, vat.Description, vat.Rate.ToString("#0.00"), vat.SumOut.ToString("#0.00"),
				vat.SumIn.ToString("#0.00"), vat.NetSumOut.ToString("#0.00"), vat.NetSumIn.ToString("#0.00") };
		}
	}

	/// <summary>
	/// Stock categories: code and category.
	/// </summary>
	public class cStockCatListView : cCodeListView
	{
		private cStockCatList objList = new cStockCatList();

		public cStockCatListView() : base("Code", "Category") { }

		public cStockCatList ItemList
		{
			get { return objList; }
			set { objList = value; PopulateList(); }
		}

		protected override IList List { get { return objList; } }

		protected override string[] ItemTexts(object item)
		{
			cStockCategory category = (cStockCategory)item;
			return new string[] { category.Code, category.Category };
		}
	}
}
