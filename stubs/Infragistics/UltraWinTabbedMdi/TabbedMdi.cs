// Stand-in for Infragistics.Win.UltraWinTabbedMdi (Infragistics WinForms controls) over the MDI children of a form: one tab
// per child in the order the children came; the tabs of visible children make up the one tab group, the rest are hidden.
using System;
using System.Collections;
using System.ComponentModel;
using System.Reflection;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTabbedMdi
{
    public enum MdiTabGroupPosition { First = 0, Last = 1 }

    public enum MdiTabPosition { First = 0, Last = 1 }

    public delegate void MdiTabEventHandler(object sender, MdiTabEventArgs e);

    public class MdiTabEventArgs : EventArgs
    {
        public MdiTabEventArgs(MdiTab tab) { Tab = tab; }

        public MdiTab Tab { get; }
    }

    public class MdiTabSettings
    {
        public DefaultableBoolean AllowClose { get; set; }
        public int TabWidth { get; set; }
        public Appearance TabAppearance { get; set; } = new Appearance();
    }

    public class MdiTabGroupSettings
    {
        public DefaultableBoolean ShowCloseButton { get; set; }
        public UltraWinTabs.TabStyle TabStyle { get; set; }
    }

    public class MdiTab
    {
        private readonly UltraTabbedMdiManager manager;
        private string text;

        internal MdiTab(UltraTabbedMdiManager manager, Form form)
        {
            this.manager = manager;
            Form = form;
        }

        public Form Form { get; }
        public MdiTabSettings Settings { get; } = new MdiTabSettings();

        public string Text
        {
            get => text ?? Form.Text;
            set => text = value;
        }

        // A hidden tab joins the tab group by showing its form; there must be a group to join.
        public void MoveToGroup(MdiTabGroupPosition position)
        {
            if (manager.TabGroups.Count == 0) throw new InvalidOperationException("There is no tab group to move the tab to.");
            Form.Visible = true;
        }

        public void MoveToNewGroup(MdiTabGroupPosition position) => Form.Visible = true;

        // Moves this tab before (First) or after (Last) the given tab.
        public void Reposition(MdiTab relativeTab, MdiTabPosition position) => manager.Reposition(this, relativeTab, position);
    }

    public class MdiTabsCollection : IEnumerable
    {
        private readonly ArrayList list;

        internal MdiTabsCollection(ArrayList list) { this.list = list; }

        public int Count => list.Count;

        public MdiTab this[int index] => (MdiTab)list[index];

        public int IndexOf(MdiTab tab) => list.IndexOf(tab);

        // The position of the tab of this form, -1 when it has none here.
        public int IndexOf(Form form)
        {
            for (int i = 0; i < list.Count; i++)
                if (((MdiTab)list[i]).Form == form) return i;
            return -1;
        }

        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class MdiTabGroup
    {
        internal MdiTabGroup(MdiTabsCollection tabs, MdiTabGroupSettings settings, MdiTabSettings tabSettings)
        {
            Tabs = tabs;
            Settings = settings;
            TabSettings = tabSettings;
        }

        public MdiTabsCollection Tabs { get; }
        public MdiTabGroupSettings Settings { get; }
        public MdiTabSettings TabSettings { get; }
    }

    public class MdiTabGroupsCollection : IEnumerable
    {
        private readonly ArrayList list;

        internal MdiTabGroupsCollection(ArrayList list) { this.list = list; }

        public int Count => list.Count;

        public MdiTabGroup this[int index] => (MdiTabGroup)list[index];

        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class UltraTabbedMdiManager : UltraComponentControlManagerBase
    {
        private readonly ArrayList tabs = new ArrayList();
        private readonly MdiTabGroupSettings groupSettings = new MdiTabGroupSettings();
        private readonly MdiTabSettings groupTabSettings = new MdiTabSettings();
        private Form mdiParent;
        private Form activated;

        public UltraTabbedMdiManager() { }

        public UltraTabbedMdiManager(IContainer container) { container?.Add(this); }

        public MdiTabGroupSettings TabGroupSettings => groupSettings;
        public int MaxTabGroups { get; set; }

        public Form MdiParent
        {
            get => mdiParent;
            set
            {
                if (mdiParent != null) mdiParent.MdiChildActivate -= OnMdiChildActivate;
                mdiParent = value;
                if (mdiParent != null) mdiParent.MdiChildActivate += OnMdiChildActivate;
            }
        }

        public event MdiTabEventHandler TabDisplaying;
        public event MdiTabEventHandler TabDisplayed;

        // The one group of the visible children's tabs; none when no child is visible.
        public MdiTabGroupsCollection TabGroups
        {
            get
            {
                var shown = Select(true);
                var groups = new ArrayList();
                if (shown.Count > 0) groups.Add(new MdiTabGroup(new MdiTabsCollection(shown), groupSettings, groupTabSettings));
                return new MdiTabGroupsCollection(groups);
            }
        }

        public MdiTabsCollection HiddenTabs => new MdiTabsCollection(Select(false));

        public MdiTab TabFromForm(Form form)
        {
            Sync();
            foreach (MdiTab tab in tabs)
                if (tab.Form == form) return tab;
            return null;
        }

        internal void Reposition(MdiTab tab, MdiTab relativeTab, MdiTabPosition position)
        {
            Sync();
            if (tab == relativeTab || !tabs.Contains(relativeTab)) return;
            tabs.Remove(tab);
            int at = tabs.IndexOf(relativeTab);
            tabs.Insert(position == MdiTabPosition.First ? at : at + 1, tab);
        }

        private ArrayList Select(bool visible)
        {
            Sync();
            var found = new ArrayList();
            foreach (MdiTab tab in tabs)
                if (tab.Form.Visible == visible) found.Add(tab);
            return found;
        }

        // Mono raises a child's Activated only when the main form's ActiveControl was not that child yet, which the keyboard
        // it first hands to the child's control makes it (a window chosen from the Windows menu, a form brought forward
        // again): a known child activated without its Activated gets it here, as on Windows (a new child's came before its tab).
        private void OnMdiChildActivate(object sender, EventArgs e)
        {
            Form child = mdiParent.ActiveMdiChild;
            bool known = false;
            foreach (MdiTab tab in tabs) known |= tab.Form == child;
            Sync();
            if (child == null || child == activated) return;
            if (!known) activated = child;
            else typeof(Form).GetMethod("OnActivated", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(child, new object[] { EventArgs.Empty });
        }

        // As on Windows, closing a child activates the one behind it (Mono's first shown child). Mono raises its Activated
        // only when the keyboard was not on it yet: if none was raised since the closing began, the keyboard is taken back
        // and the child activated again.
        private void OnChildClosed(object sender, FormClosedEventArgs e)
        {
            Form behind = mdiParent.ActiveMdiChild;
            if (e.CloseReason == CloseReason.MdiFormClosing || behind == null || behind == activated) return;
            mdiParent.ActiveControl = behind.Parent;
            behind.Activate();
        }

        // Brings the tabs in line with the parent's MDI children: a tab for each new child, none for children gone.
        private void Sync()
        {
            if (mdiParent == null) return;
            Form[] children = mdiParent.MdiChildren;
            for (int i = tabs.Count - 1; i >= 0; i--)
                if (Array.IndexOf(children, ((MdiTab)tabs[i]).Form) < 0) tabs.RemoveAt(i);
            foreach (Form child in children)
            {
                bool known = false;
                foreach (MdiTab tab in tabs)
                    if (tab.Form == child) { known = true; break; }
                if (known) continue;
                var added = new MdiTab(this, child);
                tabs.Add(added);
                child.FormClosing += (s, e) => activated = null;
                child.Activated += (s, e) => activated = child;
                child.FormClosed += OnChildClosed;
                if (!Enabled) continue;
                TabDisplaying?.Invoke(this, new MdiTabEventArgs(added));
                TabDisplayed?.Invoke(this, new MdiTabEventArgs(added));
            }
        }
    }
}
