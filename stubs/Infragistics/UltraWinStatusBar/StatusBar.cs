// Stand-in for Infragistics.Win.UltraWinStatusBar (Infragistics WinForms controls) over a StatusStrip: each panel is a
// status label showing its text and image; a double-click on a panel raises PanelDoubleClick.
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinStatusBar
{
    public enum PanelSizingMode { Default = 0, Spring = 1 }

    public enum StatusBarEventIds { PanelClick = 0, PanelDoubleClick = 1 }

    public delegate void PanelClickEventHandler(object sender, PanelClickEventArgs e);

    public class PanelClickEventArgs : EventArgs
    {
        public PanelClickEventArgs(UltraStatusPanel panel) { Panel = panel; }

        public UltraStatusPanel Panel { get; }
    }

    public class StatusBarEventManager
    {
        public bool AllEventsEnabled { get; set; } = true;

        /// <summary>
        /// The event id is ignored, so only AllEventsEnabled decides, unlike Infragistics, whose
        /// event manager can also turn single events off.
        /// </summary>
        public bool CanFireEvent(StatusBarEventIds eventId) => AllEventsEnabled;
    }

    public class UltraStatusPanel
    {
        private string text = string.Empty;
        private int width = 100;
        private PanelSizingMode sizingMode;

        public UltraStatusPanel() { Label.DoubleClickEnabled = true; }

        internal ToolStripStatusLabel Label { get; } = new ToolStripStatusLabel { AutoSize = false, TextAlign = ContentAlignment.MiddleLeft };

        public string Key { get; set; }
        public Appearance Appearance { get; set; } = new Appearance();

        public string Text { get => text; set { text = value ?? string.Empty; Label.Text = text; } }
        public int Width { get => width; set { width = value; Label.Width = value; } }

        public PanelSizingMode SizingMode
        {
            get => sizingMode;
            set { sizingMode = value; Label.Spring = value == PanelSizingMode.Spring; }
        }

        // Shows the appearance set since the last refresh.
        internal void ApplyAppearance(Font baseFont)
        {
            Label.Image = Appearance.Image as Image;
            Label.ForeColor = Appearance.ForeColor.IsEmpty ? SystemColors.ControlText : Appearance.ForeColor;
            Label.Font = Appearance.ResolveFont(baseFont);
        }
    }

    public class UltraStatusPanelsCollection : IEnumerable
    {
        private readonly ArrayList list = new ArrayList();
        private readonly UltraStatusBar bar;

        internal UltraStatusPanelsCollection(UltraStatusBar bar) { this.bar = bar; }

        public int Count => list.Count;

        public UltraStatusPanel this[int index] => (UltraStatusPanel)list[index];

        public UltraStatusPanel this[string key]
        {
            get
            {
                foreach (UltraStatusPanel panel in list)
                    if (string.Equals(panel.Key, key, StringComparison.OrdinalIgnoreCase)) return panel;
                throw new ArgumentException("Key not found: " + key);
            }
        }

        public UltraStatusPanel Add(UltraStatusPanel panel)
        {
            list.Add(panel);
            bar.Items.Add(panel.Label);
            panel.Label.DoubleClick += (s, e) => bar.OnPanelDoubleClick(panel);
            return panel;
        }

        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class UltraStatusBar : StatusStrip
    {
        public UltraStatusBar()
        {
            Panels = new UltraStatusPanelsCollection(this);
            SizingGrip = false;
        }

        public UltraStatusPanelsCollection Panels { get; }
        public StatusBarEventManager EventManager { get; } = new StatusBarEventManager();
        /// <summary>
        /// BorderStylePanel and WrapText are stored and never read here, unlike Infragistics, where
        /// they change panel borders and text wrapping.
        /// </summary>
        public UIElementBorderStyle BorderStylePanel { get; set; }
        public bool WrapText { get; set; }

        public event PanelClickEventHandler PanelDoubleClick;

        internal void OnPanelDoubleClick(UltraStatusPanel panel)
        {
            if (EventManager.CanFireEvent(StatusBarEventIds.PanelDoubleClick)) PanelDoubleClick?.Invoke(this, new PanelClickEventArgs(panel));
        }

        /// <summary>
        /// Panel appearance changes reach the labels only here, unlike Infragistics, which redraws
        /// a panel when its appearance changes.
        /// </summary>
        public override void Refresh()
        {
            foreach (UltraStatusPanel panel in Panels) panel.ApplyAppearance(Font);
            base.Refresh();
        }
    }
}
