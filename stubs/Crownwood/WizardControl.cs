// Stand-in for Crownwood.Magic.Controls.WizardControl/WizardPage (Crownwood Magic UI library), over
// plain Windows Forms: a header with the page's caption and subtitle, the selected page, and
// Back, Next, Finish and Cancel buttons.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Crownwood.Magic.Controls
{
	public class WizardPage : Panel
	{
		public string Title { get; set; } = "";
		public string CaptionTitle { get; set; } = "";
		public string SubTitle { get; set; } = "";

		/// <summary>A full page hides the header.</summary>
		public bool FullPage { get; set; }
	}

	public class WizardPageCollection
	{
		private readonly WizardControl owner;
		private readonly List<WizardPage> pages = new List<WizardPage>();

		internal WizardPageCollection(WizardControl owner)
		{
			this.owner = owner;
		}

		public void AddRange(WizardPage[] values)
		{
			pages.AddRange(values);
			owner.ShowPage();
		}

		internal int Count
		{
			get { return pages.Count; }
		}

		internal WizardPage this[int index]
		{
			get { return pages[index]; }
		}
	}

	public class WizardControl : UserControl
	{
		private readonly Label caption = new Label();
		private readonly Label subTitle = new Label();
		private readonly Panel header = new Panel();
		private readonly Panel pageArea = new Panel();
		private readonly FlowLayoutPanel buttons = new FlowLayoutPanel();
		private readonly Button backButton = new Button();
		private readonly Button nextButton = new Button();
		private readonly Button finishButton = new Button();
		private readonly Button cancelButton = new Button();
		private readonly WizardPageCollection wizardPages;
		private int selectedIndex;

		public event EventHandler FinishClick;
		public event EventHandler CancelClick;

		public WizardControl()
		{
			wizardPages = new WizardPageCollection(this);
			caption.Font = new Font(Font, FontStyle.Bold);
			caption.Dock = DockStyle.Top;
			subTitle.Dock = DockStyle.Top;
			header.Height = 48;
			header.Dock = DockStyle.Top;
			header.Controls.Add(subTitle);
			header.Controls.Add(caption);
			backButton.Text = "< Back";
			nextButton.Text = "Next >";
			finishButton.Text = "Finish";
			cancelButton.Text = "Cancel";
			backButton.Click += (sender, e) => SelectedIndex = selectedIndex - 1;
			nextButton.Click += (sender, e) => SelectedIndex = selectedIndex + 1;
			finishButton.Click += (sender, e) => { if (FinishClick != null) FinishClick(this, e); };
			cancelButton.Click += (sender, e) => { if (CancelClick != null) CancelClick(this, e); };
			buttons.FlowDirection = FlowDirection.RightToLeft;
			buttons.Height = 34;
			buttons.Dock = DockStyle.Bottom;
			buttons.Controls.AddRange(new Control[] { cancelButton, finishButton, nextButton, backButton });
			pageArea.Dock = DockStyle.Fill;
			Controls.Add(pageArea);
			Controls.Add(header);
			Controls.Add(buttons);
		}

		public string Title { get; set; } = "";

		public WizardPageCollection WizardPages
		{
			get { return wizardPages; }
		}

		public Button FinishButton
		{
			get { return finishButton; }
		}

		public int SelectedIndex
		{
			get { return selectedIndex; }
			set
			{
				selectedIndex = value;
				ShowPage();
			}
		}

		/// <summary>Pages are filled in after they are added, so their captions are read again here.</summary>
		protected override void OnLoad(EventArgs e)
		{
			ShowPage();
			base.OnLoad(e);
		}

		/// <summary>Shows the selected page, when there is one, and sets Back and Next.</summary>
		internal void ShowPage()
		{
			pageArea.Controls.Clear();
			backButton.Enabled = selectedIndex > 0;
			nextButton.Enabled = selectedIndex < wizardPages.Count - 1;
			if (selectedIndex < 0 || selectedIndex >= wizardPages.Count)
				return;
			WizardPage page = wizardPages[selectedIndex];
			caption.Text = page.CaptionTitle.Length > 0 ? page.CaptionTitle : Title;
			subTitle.Text = page.SubTitle;
			header.Visible = !page.FullPage;
			page.Dock = DockStyle.Fill;
			pageArea.Controls.Add(page);
		}
	}
}
