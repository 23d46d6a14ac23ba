// Stand-in for Infragistics.Win.UltraWinExplorerBar (Infragistics WinForms controls) as a navigation pane over plain Windows
// Forms: the selected group's container fills the top, a header button per group sits below; choosing a group raises the
// cancelable SelectedGroupChanging first.
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinExplorerBar
{
    public enum GroupStyle { Default = 0, HeaderOnly = 1, ToolbarsXPPopout = 2 }

    public enum ItemStyle { Default = 0, CheckBox = 1 }

    public enum UltraExplorerBarStyle { Default = 0, OutlookNavigationPane = 1 }

    public enum UltraExplorerBarViewStyle { Default = 0, Office2003 = 1 }

    public delegate void CancelableGroupEventHandler(object sender, CancelableGroupEventArgs e);

    public class CancelableGroupEventArgs : System.ComponentModel.CancelEventArgs
    {
        public CancelableGroupEventArgs(UltraExplorerBarGroup group) { Group = group; }

        public UltraExplorerBarGroup Group { get; }
    }

    public class GroupAppearancesSmall
    {
        public Appearance HeaderAppearance { get; set; } = new Appearance();
    }

    public class UltraExplorerBarGroupSettings
    {
        /// <summary>
        /// Style and ShowToolTips are only kept here. Every header is a plain button that shows its
        /// ToolTipText whenever that is set, whereas Infragistics draws each group by its
        /// GroupStyle and hides tooltips when ShowToolTips is False.
        /// </summary>
        public GroupStyle Style { get; set; }
        public DefaultableBoolean ShowToolTips { get; set; }
        public GroupAppearancesSmall AppearancesLarge { get; } = new GroupAppearancesSmall();
        public GroupAppearancesSmall AppearancesSmall { get; } = new GroupAppearancesSmall();
    }

    public class UltraExplorerBarItemSettings
    {
        public ItemStyle Style { get; set; }
    }

    // The panel a group shows when it is selected.
    public class UltraExplorerBarContainerControl : Panel { }

    public class UltraExplorerBarGroup
    {
        private string text = string.Empty;
        private bool enabled = true;

        public UltraExplorerBarGroup() { }

        public string Key { get; set; }
        public object Tag { get; set; }
        public string ToolTipText { get; set; }
        public UltraExplorerBarGroupSettings Settings { get; } = new UltraExplorerBarGroupSettings();
        public UltraExplorerBarItemSettings ItemSettings { get; } = new UltraExplorerBarItemSettings();
        public UltraExplorerBarContainerControl Container { get; } = new UltraExplorerBarContainerControl();
        internal UltraExplorerBar ExplorerBar { get; set; }

        public string Text { get => text; set { text = value ?? string.Empty; ExplorerBar?.Arrange(); } }
        public bool Enabled { get => enabled; set { enabled = value; ExplorerBar?.Arrange(); } }
    }

    public class UltraExplorerBarGroupsCollection : IEnumerable
    {
        private readonly ArrayList list = new ArrayList();
        private readonly UltraExplorerBar bar;

        internal UltraExplorerBarGroupsCollection(UltraExplorerBar bar) { this.bar = bar; }

        public int Count => list.Count;

        public UltraExplorerBarGroup this[int index] => (UltraExplorerBarGroup)list[index];

        public UltraExplorerBarGroup this[string key]
        {
            get
            {
                int index = IndexOf(key);
                if (index < 0) throw new ArgumentException("Key not found: " + key);
                return (UltraExplorerBarGroup)list[index];
            }
        }

        // The first group added to an empty bar becomes its selected group.
        public UltraExplorerBarGroup Add(UltraExplorerBarGroup group)
        {
            if (!string.IsNullOrEmpty(group.Key) && IndexOf(group.Key) >= 0) throw new ArgumentException("Key already exists: " + group.Key);
            list.Add(group);
            group.ExplorerBar = bar;
            bar.Controls.Add(group.Container);
            if (bar.SelectedGroup == null) bar.Select(group);
            bar.Arrange();
            return group;
        }

        public int IndexOf(string key)
        {
            for (int i = 0; i < list.Count; i++)
                if (string.Equals(((UltraExplorerBarGroup)list[i]).Key, key, StringComparison.OrdinalIgnoreCase)) return i;
            return -1;
        }

        public int IndexOf(UltraExplorerBarGroup group) => list.IndexOf(group);

        public void Clear()
        {
            foreach (UltraExplorerBarGroup group in list)
            {
                bar.Controls.Remove(group.Container);
                group.ExplorerBar = null;
            }
            list.Clear();
            bar.Select(null);
            bar.Arrange();
        }

        // Only the headers stay in view: no group's container shows; in the navigation pane the selected group's stays.
        public void CollapseAll()
        {
            bar.Collapsed = bar.Style != UltraExplorerBarStyle.OutlookNavigationPane;
            bar.Arrange();
        }

        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class UltraExplorerBar : Control, System.ComponentModel.ISupportInitialize
    {
        /// <summary>
        /// Every header button gets this fixed height, whatever its font or image. All headers stay
        /// full buttons, without the overflow area and splitter that the Infragistics navigation
        /// pane has.
        /// </summary>
        private const int HeaderHeight = 28;
        private readonly ToolTip toolTip = new ToolTip();
        private readonly ArrayList headers = new ArrayList();
        private UltraExplorerBarGroup selectedGroup;

        public UltraExplorerBar() { Groups = new UltraExplorerBarGroupsCollection(this); }

        public UltraExplorerBarGroupsCollection Groups { get; }
        public ImageList ImageListLarge { get; set; }
        public bool ShowDefaultContextMenu { get; set; }
        public UltraExplorerBarStyle Style { get; set; }
        public UltraExplorerBarViewStyle ViewStyle { get; set; }
        internal bool Collapsed { get; set; }

        public event CancelableGroupEventHandler SelectedGroupChanging;

        // Choosing another group asks SelectedGroupChanging first; a cancel keeps the current group.
        public UltraExplorerBarGroup SelectedGroup
        {
            get => selectedGroup;
            set
            {
                if (value == selectedGroup) return;
                var e = new CancelableGroupEventArgs(value);
                SelectedGroupChanging?.Invoke(this, e);
                if (e.Cancel) return;
                Select(value);
                Arrange();
            }
        }

        public void BeginInit() { }

        public void EndInit() => Arrange();

        internal void Select(UltraExplorerBarGroup group)
        {
            selectedGroup = group;
            Collapsed = false;
        }

        // Makes the header buttons again and shows the selected group's container.
        internal void Arrange()
        {
            foreach (Button old in headers)
            {
                Controls.Remove(old);
                old.Dispose();
            }
            headers.Clear();
            foreach (UltraExplorerBarGroup group in Groups)
            {
                UltraExplorerBarGroup target = group;
                var header = new Button
                {
                    Text = group.Text,
                    Enabled = group.Enabled,
                    TextAlign = ContentAlignment.MiddleLeft,
                    ImageAlign = ContentAlignment.MiddleLeft,
                    TextImageRelation = TextImageRelation.ImageBeforeText,
                    Image = group.Settings.AppearancesSmall.HeaderAppearance.Image as Image,
                    Font = group == selectedGroup ? new Font(Font, FontStyle.Bold) : Font,
                };
                header.Click += (s, e) => SelectedGroup = target;
                if (!string.IsNullOrEmpty(group.ToolTipText)) toolTip.SetToolTip(header, group.ToolTipText);
                headers.Add(header);
                Controls.Add(header);
                group.Container.Visible = group == selectedGroup && !Collapsed;
            }
            PerformLayout();
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            int top = ClientSize.Height - headers.Count * HeaderHeight;
            for (int i = 0; i < headers.Count; i++)
                ((Button)headers[i]).SetBounds(0, top + i * HeaderHeight, ClientSize.Width, HeaderHeight);
            foreach (UltraExplorerBarGroup group in Groups)
                group.Container.SetBounds(0, 0, ClientSize.Width, Math.Max(0, top));
        }
    }
}
