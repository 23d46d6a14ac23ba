// Stand-in for Infragistics.Win.UltraWinTabControl and the tab enums of Infragistics.Win.UltraWinTabs (Infragistics WinForms
// controls): a row of tab buttons over pages that hold their controls; only the selected tab's page shows.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTabs
{
    public enum TabLayoutStyle { Default = 0, SingleRowFixed = 1 }

    public enum TabStyle { Default = 0, VisualStudio = 1 }
}

namespace Infragistics.Win.UltraWinTabControl
{
    public enum UltraTabControlStyle { Default = 0 }

    public class UltraTabPageControl : Panel { }

    // Holds controls shown on every page; the stand-in keeps it out of sight as the designer places it.
    public class UltraTabSharedControlsPage : Panel { }

    public class UltraTab
    {
        private string text = string.Empty;
        private bool visible = true;
        private UltraTabPageControl tabPage;

        public UltraTab() { }

        public UltraTab(string key, string text)
        {
            Key = key;
            this.text = text;
        }

        public string Key { get; set; }
        public string ToolTipText { get; set; }
        public Appearance Appearance { get; set; } = new Appearance();
        internal UltraTabControl Control { get; set; }

        public int Index => Control == null ? -1 : Control.Tabs.IndexOf(this);

        public string Text { get => text; set { text = value ?? string.Empty; Control?.RefreshTabs(); } }

        public UltraTabPageControl TabPage
        {
            get => tabPage;
            set
            {
                tabPage = value;
                Control?.Attach(this);
            }
        }

        public bool Visible
        {
            get => visible;
            set
            {
                visible = value;
                if (!visible && Selected) Control.SelectFirstVisible();
                Control?.RefreshTabs();
            }
        }

        public bool Selected
        {
            get => Control != null && Control.ActiveTab == this;
            set { if (value && Control != null) Control.ActiveTab = this; }
        }
    }

    public class UltraTabsCollection : IEnumerable
    {
        private readonly ArrayList list = new ArrayList();
        private readonly UltraTabControl control;

        internal UltraTabsCollection(UltraTabControl control) { this.control = control; }

        public int Count => list.Count;

        public UltraTab this[int index] => (UltraTab)list[index];

        public UltraTab this[string key]
        {
            get
            {
                foreach (UltraTab tab in list)
                    if (string.Equals(tab.Key, key, StringComparison.OrdinalIgnoreCase)) return tab;
                throw new ArgumentException("Key not found: " + key);
            }
        }

        public int IndexOf(UltraTab tab) => list.IndexOf(tab);

        // A tab added by key gets a new page of its own.
        public UltraTab Add(string key, string text)
        {
            var tab = new UltraTab(key, text) { TabPage = new UltraTabPageControl() };
            Add(tab);
            return tab;
        }

        public void AddRange(UltraTab[] tabs)
        {
            foreach (UltraTab tab in tabs) Add(tab);
        }

        private void Add(UltraTab tab)
        {
            list.Add(tab);
            tab.Control = control;
            control.Attach(tab);
            if (control.ActiveTab == null && tab.Visible) control.ActiveTab = tab;
            control.RefreshTabs();
        }

        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class UltraTabControl : Control, ISupportInitialize
    {
        private readonly ToolStrip header = new ToolStrip { GripStyle = ToolStripGripStyle.Hidden, Dock = DockStyle.None, AutoSize = false };
        private UltraTab activeTab;

        public UltraTabControl()
        {
            Tabs = new UltraTabsCollection(this);
            Controls.Add(header);
        }

        public UltraTabsCollection Tabs { get; }
        public UltraTabSharedControlsPage SharedControlsPage { get; set; }
        /// <summary>
        /// ActiveTabAppearance, like each tab's Appearance, is never applied here, unlike
        /// Infragistics, which draws the selected tab with it.
        /// </summary>
        public Appearance ActiveTabAppearance { get; set; } = new Appearance();
        /// <summary>
        /// TabLayoutStyle, Style and HotTrack are stored and never read: the header is always a
        /// plain ToolStrip row of buttons, unlike Infragistics, where they change the tabs' layout
        /// and look.
        /// </summary>
        public UltraWinTabs.TabLayoutStyle TabLayoutStyle { get; set; }
        public UltraTabControlStyle Style { get; set; }
        public bool HotTrack { get; set; }

        public UltraTab SelectedTab { get => ActiveTab; set => ActiveTab = value; }

        public UltraTab ActiveTab
        {
            get => activeTab;
            set
            {
                if (activeTab == value) return;
                activeTab = value;
                foreach (UltraTab tab in Tabs)
                    if (tab.TabPage != null) tab.TabPage.Visible = tab == activeTab;
                RefreshTabs();
            }
        }

        public void BeginInit() { }

        public void EndInit() => PerformLayout();

        internal void Attach(UltraTab tab)
        {
            if (tab.TabPage == null) return;
            if (!Controls.Contains(tab.TabPage)) Controls.Add(tab.TabPage);
            tab.TabPage.Visible = tab == activeTab;
            PerformLayout();
        }

        internal void SelectFirstVisible()
        {
            foreach (UltraTab tab in Tabs)
                if (tab.Visible) { ActiveTab = tab; return; }
            ActiveTab = null;
        }

        internal void RefreshTabs()
        {
            header.Items.Clear();
            foreach (UltraTab tab in Tabs)
            {
                if (!tab.Visible) continue;
                UltraTab target = tab;
                var button = new ToolStripButton(tab.Text) { Checked = tab == activeTab, ToolTipText = tab.ToolTipText };
                button.Click += (s, e) => ActiveTab = target;
                header.Items.Add(button);
            }
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            int top = header.PreferredSize.Height;
            header.SetBounds(0, 0, ClientSize.Width, top);
            var pageBounds = new Rectangle(0, top, ClientSize.Width, Math.Max(0, ClientSize.Height - top));
            foreach (UltraTab tab in Tabs)
                if (tab.TabPage != null) tab.TabPage.Bounds = pageBounds;
            if (SharedControlsPage != null) SharedControlsPage.Visible = false;
        }
    }
}
