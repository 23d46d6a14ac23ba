// Stand-in for Infragistics.Win.UltraWinToolbars (Infragistics WinForms controls) over plain Windows Forms strips:
// the manager keeps the tools by key, each toolbar shows as a ToolStrip (a MenuStrip for the main menu bar) in the top
// dock area, popup menus as drop-downs and context menus, and a click raises ToolClick on the tool and on the manager.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolbars
{
    // DefaultForToolType shows images on toolbars and image and text in menus; the context menus set value 4 by number.
    public enum ToolDisplayStyle { DefaultForToolType = 0, ImageAndText = 1, TextOnlyAlways = 2, ImageAndTextOnlyInMenus = 4 }

    public enum DockedPosition { Top = 0, Bottom = 1, Left = 2, Right = 3 }

    public enum ToolbarStyle { Default = 0, Office2003 = 1 }

    public enum PopupStyle { Default = 0, Menu = 1, Toolbar = 2 }

    // Segmented (set by number, 3) splits a popup on a toolbar into a button that raises the popup's ToolClick and an arrow.
    public enum DropDownArrowStyle { Default = 0, Segmented = 3 }

    public delegate void ToolClickEventHandler(object sender, ToolClickEventArgs e);

    public delegate void BeforeToolDropdownEventHandler(object sender, BeforeToolDropdownEventArgs e);

    public class ToolClickEventArgs : EventArgs
    {
        public ToolClickEventArgs(ToolBase tool) { Tool = tool; }

        public ToolBase Tool { get; }
    }

    public class BeforeToolDropdownEventArgs : CancelEventArgs
    {
        public BeforeToolDropdownEventArgs(ToolBase tool) { Tool = tool; }

        public ToolBase Tool { get; }
    }

    public class AppearancesSmall
    {
        private readonly ToolBase tool;
        private Appearance appearance = new Appearance();

        internal AppearancesSmall(ToolBase tool) { this.tool = tool; }

        public Appearance Appearance
        {
            get => appearance;
            set { appearance = value ?? new Appearance(); tool.Changed(); }
        }
    }

    // The properties a tool shares with every instance of it placed on toolbars and menus.
    public class SharedProps
    {
        private readonly ToolBase tool;
        private string caption = string.Empty;
        private string toolTipText = string.Empty;
        private ToolDisplayStyle displayStyle;
        private bool enabled = true;
        private bool visible = true;

        internal SharedProps(ToolBase tool)
        {
            this.tool = tool;
            AppearancesSmall = new AppearancesSmall(tool);
        }

        public string Caption { get => caption; set { caption = value ?? string.Empty; tool.Changed(); } }
        public string ToolTipText { get => toolTipText; set { toolTipText = value ?? string.Empty; tool.Changed(); } }
        public ToolDisplayStyle DisplayStyle { get => displayStyle; set { displayStyle = value; tool.Changed(); } }
        public bool Enabled { get => enabled; set { enabled = value; tool.Changed(); } }
        public bool Visible { get => visible; set { visible = value; tool.Changed(); } }
        public string Category { get; set; }
        public AppearancesSmall AppearancesSmall { get; }
    }

    // The properties of one placement of a tool.
    public class InstanceProps
    {
        private readonly ToolBase tool;
        private bool isFirstInGroup;

        internal InstanceProps(ToolBase tool) { this.tool = tool; }

        // Puts a separator ahead of this instance.
        public bool IsFirstInGroup { get => isFirstInGroup; set { isFirstInGroup = value; tool.Changed(); } }
    }

    public abstract class ToolBase
    {
        private SharedProps sharedProps;
        private ToolBase root;

        protected ToolBase(string key)
        {
            Key = key;
            sharedProps = new SharedProps(this);
            InstanceProps = new InstanceProps(this);
        }

        public string Key { get; }
        public object Tag { get; set; }
        public SharedProps SharedProps => sharedProps;
        public InstanceProps InstanceProps { get; }

        // The tool in the manager's Tools that this instance was placed from (itself for a tool not placed from another).
        public ToolBase UnderlyingTool => root ?? this;

        public string CaptionResolved => SharedProps.Caption;

        public event ToolClickEventHandler ToolClick;

        // The manager whose Tools hold this tool (or the tool it was placed from).
        internal UltraToolbarsManager Manager { get; set; }

        internal UltraToolbarsManager ResolvedManager => UnderlyingTool.Manager;

        // A new instance of this tool for a toolbar or menu, sharing its SharedProps.
        internal ToolBase CreateInstance()
        {
            ToolBase copy = NewOfSameKind();
            copy.sharedProps = sharedProps;
            copy.root = UnderlyingTool;
            return copy;
        }

        protected abstract ToolBase NewOfSameKind();

        internal void Changed() => ResolvedManager?.Invalidate();

        // A click on this instance: ToolClick on it, on the tool it was placed from, then on the manager.
        internal void PerformClick()
        {
            var e = new ToolClickEventArgs(this);
            ToolClick?.Invoke(this, e);
            if (root != null) root.ToolClick?.Invoke(root, e);
            ResolvedManager?.OnToolClick(e);
        }

        // The strip item that shows this instance; inMenu for a drop-down, otherwise a toolbar.
        internal virtual ToolStripItem CreateItem(bool inMenu)
        {
            ToolStripItem item = inMenu ? (ToolStripItem)new ToolStripMenuItem() : new ToolStripButton();
            Style(item, inMenu);
            item.Click += (s, e) => PerformClick();
            return item;
        }

        internal void Style(ToolStripItem item, bool inMenu)
        {
            item.Text = SharedProps.Caption;
            item.ToolTipText = SharedProps.ToolTipText;
            item.Enabled = SharedProps.Enabled;
            item.Image = ResolveImage();
            ToolDisplayStyle style = SharedProps.DisplayStyle;
            if (style == ToolDisplayStyle.TextOnlyAlways || item.Image == null)
                item.DisplayStyle = ToolStripItemDisplayStyle.Text;
            else if (inMenu || style == ToolDisplayStyle.ImageAndText)
                item.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText;
            else
                item.DisplayStyle = ToolStripItemDisplayStyle.Image;
        }

        private Image ResolveImage()
        {
            object image = SharedProps.AppearancesSmall.Appearance.Image;
            if (image is Image picture) return picture;
            ImageList list = ResolvedManager?.ImageListSmall;
            if (list != null && image is int index && index >= 0 && index < list.Images.Count) return list.Images[index];
            if (list != null && image is string name && list.Images.ContainsKey(name)) return list.Images[name];
            return null;
        }
    }

    public class ButtonTool : ToolBase
    {
        public ButtonTool(string key) : base(key) { }

        protected override ToolBase NewOfSameKind() => new ButtonTool(Key);
    }

    public class PopupMenuSettings
    {
        public DefaultableBoolean IsSideStripVisible { get; set; }
        public string SideStripText { get; set; }
        public Appearance SideStripAppearance { get; set; } = new Appearance();
        public Appearance ToolAppearance { get; set; } = new Appearance();
        public PopupStyle PopupStyle { get; set; }
    }

    public class PopupMenuTool : ToolBase
    {
        private ToolsCollection tools;
        private PopupMenuSettings settings;
        private DropDownArrowStyle dropDownArrowStyle;

        public PopupMenuTool(string key) : base(key) { }

        // Every instance of a popup shows the same tools and settings: those of the tool it was placed from.
        public ToolsCollection Tools
        {
            get
            {
                var main = (PopupMenuTool)UnderlyingTool;
                return main.tools ?? (main.tools = new ToolsCollection(main));
            }
        }

        public PopupMenuSettings Settings
        {
            get
            {
                var main = (PopupMenuTool)UnderlyingTool;
                return main.settings ?? (main.settings = new PopupMenuSettings());
            }
        }

        public DropDownArrowStyle DropDownArrowStyle
        {
            get => ((PopupMenuTool)UnderlyingTool).dropDownArrowStyle;
            set { ((PopupMenuTool)UnderlyingTool).dropDownArrowStyle = value; Changed(); }
        }

        public event BeforeToolDropdownEventHandler BeforeToolDropdown;

        protected override ToolBase NewOfSameKind() => new PopupMenuTool(Key);

        // Shows this popup's tools as a context menu at the mouse pointer.
        public void ShowPopup()
        {
            if (!RaiseBeforeDropdown()) return;
            var menu = new ContextMenuStrip();
            Fill(menu.Items);
            menu.Closed += (s, e) => menu.BeginInvoke(new MethodInvoker(menu.Dispose));
            menu.Show(Cursor.Position);
        }

        internal override ToolStripItem CreateItem(bool inMenu)
        {
            ToolStripDropDownItem item;
            if (!inMenu && DropDownArrowStyle == DropDownArrowStyle.Segmented)
            {
                var split = new ToolStripSplitButton();
                split.ButtonClick += (s, e) => PerformClick();
                item = split;
            }
            else if (inMenu)
                item = new ToolStripMenuItem();
            else
                item = new ToolStripDropDownButton();
            Style(item, inMenu);
            Fill(item.DropDownItems);
            // A hidden item keeps an empty menu openable, so that a window list filled later still shows.
            if (item.DropDownItems.Count == 0) item.DropDownItems.Add(new ToolStripMenuItem { Visible = false });
            // The items are made again each time the menu opens, so they show the tools as they are then.
            item.DropDownOpening += (s, e) =>
            {
                if (RaiseBeforeDropdown()) Fill(item.DropDownItems);
            };
            return item;
        }

        private bool RaiseBeforeDropdown()
        {
            var e = new BeforeToolDropdownEventArgs(this);
            BeforeToolDropdown?.Invoke(this, e);
            var main = (PopupMenuTool)UnderlyingTool;
            if (main != this) main.BeforeToolDropdown?.Invoke(main, e);
            return !e.Cancel;
        }

        internal void Fill(ToolStripItemCollection items)
        {
            items.Clear();
            foreach (ToolBase tool in Tools)
            {
                if (!tool.SharedProps.Visible) continue;
                if (tool.InstanceProps.IsFirstInGroup && items.Count > 0) items.Add(new ToolStripSeparator());
                if (tool is MdiWindowListTool list)
                    list.AddWindowItems(items);
                else
                    items.Add(tool.CreateItem(true));
            }
        }
    }

    public class ListToolItem
    {
        internal ListToolItem(string text, object value)
        {
            Text = text;
            Value = value;
        }

        public string Text { get; }
        public object Value { get; }
    }

    public class ListToolItemsCollection : IEnumerable
    {
        internal readonly ArrayList List = new ArrayList();

        public int Count => List.Count;

        public ListToolItem this[int index] => (ListToolItem)List[index];

        public IEnumerator GetEnumerator() => List.GetEnumerator();
    }

    // Lists the MDI children of the form the manager docks in; a click activates the window.
    public class MdiWindowListTool : ToolBase
    {
        private ListToolItemsCollection listToolItems;

        public MdiWindowListTool(string key) : base(key) { }

        public ListToolItemsCollection ListToolItems
        {
            get
            {
                var main = (MdiWindowListTool)UnderlyingTool;
                return main.listToolItems ?? (main.listToolItems = new ListToolItemsCollection());
            }
        }

        protected override ToolBase NewOfSameKind() => new MdiWindowListTool(Key);

        public void RefreshWindowList()
        {
            ListToolItems.List.Clear();
            if (ResolvedManager?.DockWithinContainer is Form form && form.IsMdiContainer)
                foreach (Form child in form.MdiChildren)
                    ListToolItems.List.Add(new ListToolItem(child.Text, child));
        }

        internal void AddWindowItems(ToolStripItemCollection items)
        {
            RefreshWindowList();
            var active = (ResolvedManager?.DockWithinContainer as Form)?.ActiveMdiChild;
            foreach (ListToolItem listItem in ListToolItems)
            {
                var form = (Form)listItem.Value;
                var item = new ToolStripMenuItem(listItem.Text) { Checked = form == active, Enabled = SharedProps.Enabled };
                item.Click += (s, e) =>
                {
                    form.Activate();
                    PerformClick();
                };
                items.Add(item);
            }
        }
    }

    public class ToolEnumerator : IEnumerator
    {
        private readonly IEnumerator inner;

        internal ToolEnumerator(IEnumerator inner) { this.inner = inner; }

        public ToolBase Current => (ToolBase)inner.Current;

        object IEnumerator.Current => inner.Current;

        public bool MoveNext() => inner.MoveNext();

        public void Reset() => inner.Reset();
    }

    // The tools of a manager (the tools themselves, by unique key), of a toolbar or of a popup menu (instances of the
    // manager's tools, placed by key).
    public class ToolsCollection : IEnumerable
    {
        private readonly ArrayList list = new ArrayList();
        private readonly UltraToolbarsManager manager;
        private readonly object owner;

        internal ToolsCollection(UltraToolbarsManager manager) { this.manager = manager; }

        internal ToolsCollection(object owner) { this.owner = owner; }

        private UltraToolbarsManager Manager
        {
            get
            {
                if (manager != null) return manager;
                if (owner is UltraToolbar toolbar) return toolbar.Manager;
                return ((ToolBase)owner).ResolvedManager;
            }
        }

        public int Count => list.Count;

        public ToolBase this[int index] => (ToolBase)list[index];

        public ToolBase this[string key]
        {
            get
            {
                int index = IndexOf(key);
                if (index < 0) throw new ArgumentException("Key not found: " + key);
                return (ToolBase)list[index];
            }
        }

        // In the manager: adds the tool itself. On a toolbar or menu: adds an instance of a tool the manager holds,
        // or the given tool when no manager holds it.
        public ToolBase Add(ToolBase tool)
        {
            if (tool == null) throw new ArgumentNullException(nameof(tool));
            if (Exists(tool.Key)) throw new ArgumentException("Key already exists: " + tool.Key);
            if (manager != null)
            {
                tool.Manager = manager;
                list.Add(tool);
            }
            else
            {
                if (tool.ResolvedManager != null) tool = tool.CreateInstance();
                list.Add(tool);
            }
            Changed();
            return tool;
        }

        // Places an instance of the manager's tool with this key.
        public ToolBase AddTool(string key) => InsertTool(list.Count, key);

        public ToolBase InsertTool(int index, string key)
        {
            if (manager != null) throw new InvalidOperationException("Tools are added to the manager with Add.");
            UltraToolbarsManager m = Manager;
            if (m == null || !m.Tools.Exists(key)) throw new ArgumentException("Key not found: " + key);
            if (Exists(key)) throw new ArgumentException("Key already exists: " + key);
            ToolBase instance = m.Tools[key].CreateInstance();
            list.Insert(index, instance);
            Changed();
            return instance;
        }

        public bool Exists(string key) => IndexOf(key) >= 0;

        public bool Contains(ToolBase tool) => tool != null && IndexOf(tool.Key) >= 0;

        public int IndexOf(string key)
        {
            for (int i = 0; i < list.Count; i++)
                if (string.Equals(((ToolBase)list[i]).Key, key, StringComparison.OrdinalIgnoreCase)) return i;
            return -1;
        }

        public int IndexOf(ToolBase tool) => tool == null ? -1 : IndexOf(tool.Key);

        // Removes the tool, or the instance, with the given tool's key.
        public void Remove(ToolBase tool)
        {
            int index = IndexOf(tool);
            if (index >= 0) RemoveAt(index);
        }

        public void RemoveAt(int index)
        {
            ToolBase tool = (ToolBase)list[index];
            UltraToolbarsManager m = Manager;
            list.RemoveAt(index);
            if (manager != null)
            {
                tool.Manager = null;
                manager.RemoveInstances(tool.Key);
            }
            m?.Invalidate();
        }

        public void Clear()
        {
            UltraToolbarsManager m = Manager;
            if (manager != null)
                foreach (ToolBase tool in list) tool.Manager = null;
            list.Clear();
            m?.Invalidate();
        }

        public ToolEnumerator GetEnumerator() => new ToolEnumerator(list.GetEnumerator());

        IEnumerator IEnumerable.GetEnumerator() => list.GetEnumerator();

        private void Changed() => Manager?.Invalidate();
    }

    public class UltraToolbar
    {
        private bool isMainMenuBar;

        public UltraToolbar(string key)
        {
            Key = key;
            Tools = new ToolsCollection(this);
        }

        public string Key { get; }
        public ToolsCollection Tools { get; }

        // The main menu bar shows as the form's menu strip, other toolbars as tool strips.
        public bool IsMainMenuBar { get => isMainMenuBar; set { isMainMenuBar = value; Manager?.Invalidate(); } }

        internal UltraToolbarsManager Manager { get; set; }

        // What the strip shows; the strip is made again only when this changes.
        internal string Describe()
        {
            var text = new System.Text.StringBuilder(Key + "|" + IsMainMenuBar);
            foreach (ToolBase tool in Tools)
                text.Append('|').Append(tool.Key).Append(tool.SharedProps.Caption).Append(tool.SharedProps.Enabled)
                    .Append(tool.SharedProps.Visible).Append(tool.SharedProps.DisplayStyle).Append(tool.InstanceProps.IsFirstInGroup)
                    .Append(System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(tool.SharedProps.AppearancesSmall.Appearance.Image ?? ""))
                    .Append(tool is PopupMenuTool popup ? popup.DropDownArrowStyle.ToString() : "");
            return text.ToString();
        }

        // The main menu bar refills the menu strip it is given, if any.
        internal ToolStrip CreateStrip(MenuStrip menuStrip)
        {
            ToolStrip strip = IsMainMenuBar ? menuStrip ?? new MenuStrip() : new ToolStrip();
            // The items go; a menu open now only leaves the strip, as Mono's keyboard menu mode may hold it.
            for (int i = strip.Items.Count - 1; i >= 0; i--)
                if (strip.Items[i] is ToolStripDropDownItem open && open.DropDown.Visible) strip.Items.RemoveAt(i); else strip.Items[i].Dispose();
            strip.Dock = DockStyle.Top;
            strip.GripStyle = ToolStripGripStyle.Hidden;
            strip.Name = Key;
            foreach (ToolBase tool in Tools)
            {
                if (!tool.SharedProps.Visible) continue;
                if (tool.InstanceProps.IsFirstInGroup && strip.Items.Count > 0) strip.Items.Add(new ToolStripSeparator());
                strip.Items.Add(tool.CreateItem(IsMainMenuBar));
            }
            return strip;
        }
    }

    public class UltraToolbarsCollection : IEnumerable
    {
        private readonly ArrayList list = new ArrayList();
        private readonly UltraToolbarsManager manager;

        internal UltraToolbarsCollection(UltraToolbarsManager manager) { this.manager = manager; }

        public int Count => list.Count;

        public UltraToolbar this[int index] => (UltraToolbar)list[index];

        public UltraToolbar this[string key]
        {
            get
            {
                int index = IndexOf(key);
                if (index < 0) throw new ArgumentException("Key not found: " + key);
                return (UltraToolbar)list[index];
            }
        }

        public UltraToolbar AddToolbar(string key)
        {
            if (Exists(key)) throw new ArgumentException("Key already exists: " + key);
            var toolbar = new UltraToolbar(key) { Manager = manager };
            list.Add(toolbar);
            manager.Invalidate();
            return toolbar;
        }

        public bool Exists(string key) => IndexOf(key) >= 0;

        public int IndexOf(string key)
        {
            for (int i = 0; i < list.Count; i++)
                if (string.Equals(((UltraToolbar)list[i]).Key, key, StringComparison.OrdinalIgnoreCase)) return i;
            return -1;
        }

        public void RemoveAt(int index)
        {
            ((UltraToolbar)list[index]).Manager = null;
            list.RemoveAt(index);
            manager.Invalidate();
        }

        public void Clear()
        {
            foreach (UltraToolbar toolbar in list) toolbar.Manager = null;
            list.Clear();
            manager.Invalidate();
        }

        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class UltraToolbarsManager : Component, ISupportInitialize
    {
        private Control dockWithinContainer;
        private UltraToolbarsDockArea topArea;
        private bool visible = true;
        private bool rebuildPending;
        private string shown;
        private MenuStrip menuStrip;

        public UltraToolbarsManager()
        {
            Tools = new ToolsCollection(this);
            Toolbars = new UltraToolbarsCollection(this);
        }

        public UltraToolbarsManager(IContainer container) : this() { container?.Add(this); }

        public ToolsCollection Tools { get; }
        public UltraToolbarsCollection Toolbars { get; }
        public ImageList ImageListSmall { get; set; }
        public bool AlwaysShowFullMenus { get; set; }
        public int ShowFullMenusDelay { get; set; }
        public ToolbarStyle Style { get; set; }
        public bool LockToolbars { get; set; }

        public Control DockWithinContainer
        {
            get => dockWithinContainer;
            set { dockWithinContainer = value; Invalidate(); }
        }

        public bool Visible
        {
            get => visible;
            set { visible = value; Invalidate(); }
        }

        public event ToolClickEventHandler ToolClick;

        // Shows the popup menu tool with this key as a context menu.
        public void ShowPopup(string key) => ((PopupMenuTool)Tools[key]).ShowPopup();

        public void BeginInit() { }

        public void EndInit() => Invalidate();

        internal void OnToolClick(ToolClickEventArgs e) => ToolClick?.Invoke(this, e);

        // A tool removed from the manager leaves every toolbar and popup menu it was placed on.
        internal void RemoveInstances(string key)
        {
            foreach (UltraToolbar toolbar in Toolbars)
                if (toolbar.Tools.Exists(key)) toolbar.Tools.RemoveAt(toolbar.Tools.IndexOf(key));
            foreach (ToolBase tool in Tools)
                if (tool is PopupMenuTool popup && popup.Tools.Exists(key)) popup.Tools.RemoveAt(popup.Tools.IndexOf(key));
        }

        internal void RegisterDockArea(UltraToolbarsDockArea area)
        {
            if (area.DockedPosition != DockedPosition.Top || topArea == area) return;
            topArea = area;
            shown = null;
            menuStrip = null;
            area.HandleCreated += (s, e) => Rebuild();
            Invalidate();
        }

        // The strips are made again once the current changes are done.
        internal void Invalidate()
        {
            Control host = (Control)topArea ?? dockWithinContainer;
            if (host == null || rebuildPending) return;
            if (host.IsHandleCreated)
            {
                rebuildPending = true;
                host.BeginInvoke(new MethodInvoker(Rebuild));
            }
            else if (topArea == null)
            {
                host.HandleCreated -= HostHandleCreated;
                host.HandleCreated += HostHandleCreated;
            }
        }

        private void HostHandleCreated(object sender, EventArgs e) => Rebuild();

        private void Rebuild()
        {
            rebuildPending = false;
            if (topArea == null)
            {
                if (dockWithinContainer == null) return;
                var area = new UltraToolbarsDockArea { DockedPosition = DockedPosition.Top, ToolbarsManager = this };
                dockWithinContainer.Controls.Add(area);
                return;
            }
            // A rebuild queued before the window closed finds no window left to draw in.
            if (!topArea.IsHandleCreated) return;
            // The main menu bar first, then the toolbars in the order they came.
            var order = new ArrayList();
            foreach (UltraToolbar toolbar in Toolbars) if (toolbar.IsMainMenuBar) order.Add(toolbar);
            foreach (UltraToolbar toolbar in Toolbars) if (!toolbar.IsMainMenuBar) order.Add(toolbar);
            string describe = visible.ToString() + ImageListSmall?.GetHashCode();
            foreach (UltraToolbar toolbar in order) describe += "\n" + toolbar.Describe();
            // Menus open from the strips are left alone when the strips would show the same.
            if (describe == shown) return;
            shown = describe;
            topArea.SuspendLayout();
            // The menu strip is kept, as Mono's keyboard menu mode may hold it; the other strips are made again.
            while (topArea.Controls.Count > 0)
                if (topArea.Controls[0] == menuStrip) topArea.Controls.RemoveAt(0); else topArea.Controls[0].Dispose();
            int height = 0;
            if (visible)
            {
                // Docked to the top in reverse, so the first shows uppermost.
                for (int i = order.Count - 1; i >= 0; i--)
                {
                    ToolStrip strip = ((UltraToolbar)order[i]).CreateStrip(menuStrip);
                    if (strip is MenuStrip menu) menuStrip = menu;
                    topArea.Controls.Add(strip);
                    height += strip.PreferredSize.Height;
                }
            }
            topArea.Height = height;
            topArea.ResumeLayout(true);
        }
    }

    // The band of the form where the manager's toolbars show (all of them in the top one).
    public class UltraToolbarsDockArea : Panel
    {
        private DockedPosition dockedPosition;
        private UltraToolbarsManager toolbarsManager;

        public UltraToolbarsDockArea() { Dock = DockStyle.Top; }

        public DockedPosition DockedPosition
        {
            get => dockedPosition;
            set
            {
                dockedPosition = value;
                Dock = value == DockedPosition.Bottom ? DockStyle.Bottom
                    : value == DockedPosition.Left ? DockStyle.Left
                    : value == DockedPosition.Right ? DockStyle.Right : DockStyle.Top;
                toolbarsManager?.RegisterDockArea(this);
            }
        }

        public UltraToolbarsManager ToolbarsManager
        {
            get => toolbarsManager;
            set
            {
                toolbarsManager = value;
                toolbarsManager?.RegisterDockArea(this);
            }
        }
    }
}
