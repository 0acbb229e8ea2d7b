// Stand-in for Crownwood DotNetMagic (Crownwood.DotNetMagic.Controls: TabbedGroups, TabGroupSequence,
// TabGroupLeaf, TabControl, TabPage; Crownwood.DotNetMagic.Common: LayoutDirection), written on plain
// WinForms from how 003_ControlForms calls it. Only the members that project uses are here.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Crownwood.DotNetMagic.Common {
    // How a sequence places its groups: Horizontal = side by side, Vertical = one above the other.
    public enum LayoutDirection { Vertical, Horizontal }
}

namespace Crownwood.DotNetMagic.Controls {
    using Crownwood.DotNetMagic.Common;

    // When the tab strip of a TabControl shows: always, never, or only with two pages or more.
    public enum HideTabsModes { ShowAlways, HideAlways, HideUsingLogic }

    // Raised before a page closes; leave Cancel False to let the page go.
    public class TGCloseRequestEventArgs : EventArgs {
        public TGCloseRequestEventArgs(TabPage tabPage) { TabPage = tabPage; }
        public TabPage TabPage { get; }
        public bool Cancel { get; set; }
    }

    public delegate void PageCloseRequestHandler(TabbedGroups tg, TGCloseRequestEventArgs e);

    // One page: a panel filled by one control. A Form is hosted as a non-top-level child. Title is
    // what the tab shows; Text (Control.Text) is a separate value.
    public class TabPage : Panel {
        internal TabPageCollection Owner;
        internal ToolStripButton Button;
        private bool selectWhenAdded;

        public TabPage(string title, Control control) {
            Title = title ?? "";
            Dock = DockStyle.Fill;
            if (control == null) return;
            if (control is Form form) {
                form.TopLevel = false;
                form.FormBorderStyle = FormBorderStyle.None;
            }
            control.Dock = DockStyle.Fill;
            Controls.Add(control);
            control.Visible = true;
        }

        public string Title { get; }

        public bool Selected {
            get { return Owner != null ? Owner.Control.SelectedPage == this : selectWhenAdded; }
            set {
                if (Owner == null) selectWhenAdded = value;
                else if (value) Owner.Control.SelectPage(this);
            }
        }

        internal bool SelectWhenAdded => selectWhenAdded;

        protected override void Dispose(bool disposing) {
            if (disposing && Owner != null) Owner.Remove(this);
            base.Dispose(disposing);
        }
    }

    // The pages of one TabControl, in tab order.
    public class TabPageCollection : IEnumerable<TabPage> {
        private readonly List<TabPage> pages = new List<TabPage>();
        internal readonly TabControl Control;

        internal TabPageCollection(TabControl control) { Control = control; }

        public int Count => pages.Count;

        // The first page with this Title, or null.
        public TabPage this[string title] {
            get {
                foreach (TabPage p in pages) if (p.Title == title) return p;
                return null;
            }
        }

        public bool Contains(TabPage page) => page != null && pages.Contains(page);

        public TabPage Add(TabPage page) {
            if (page == null || pages.Contains(page)) return page;
            page.Owner?.Remove(page);
            pages.Add(page);
            page.Owner = this;
            Control.Attach(page);
            return page;
        }

        public void Remove(TabPage page) {
            if (page == null || !pages.Remove(page)) return;
            page.Owner = null;
            Control.Detach(page, pages);
        }

        public IEnumerator<TabPage> GetEnumerator() => pages.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    // A tab strip (one button per page and an "x" button that asks to close the selected page) above
    // the area that shows the selected page.
    public class TabControl : Control {
        private readonly ToolStrip strip = new ToolStrip();
        private readonly Panel body = new Panel();
        private HideTabsModes hideTabsMode = HideTabsModes.HideUsingLogic;
        internal TabGroupLeaf Leaf;

        public TabControl() {
            TabPages = new TabPageCollection(this);
            body.Dock = DockStyle.Fill;
            strip.Dock = DockStyle.Top;
            strip.GripStyle = ToolStripGripStyle.Hidden;
            var close = new ToolStripButton("x") { Name = "Close", ToolTipText = "Close" };
            close.Alignment = ToolStripItemAlignment.Right;
            close.Click += (s, e) => { if (SelectedPage != null) RequestClose(SelectedPage); };
            strip.Items.Add(close);
            Controls.Add(body);
            Controls.Add(strip);
            UpdateStrip();
        }

        public TabPageCollection TabPages { get; }

        public HideTabsModes HideTabsMode {
            get { return hideTabsMode; }
            set { hideTabsMode = value; UpdateStrip(); }
        }

        internal TabPage SelectedPage { get; private set; }

        internal void Attach(TabPage page) {
            page.Visible = false;
            body.Controls.Add(page);
            page.Button = new ToolStripButton(page.Title);
            page.Button.Click += (s, e) => SelectPage(page);
            page.Button.MouseUp += (s, e) => { if (e.Button == MouseButtons.Middle) RequestClose(page); };
            strip.Items.Add(page.Button);
            if (SelectedPage == null || page.SelectWhenAdded) SelectPage(page);
            UpdateStrip();
        }

        internal void Detach(TabPage page, List<TabPage> rest) {
            if (page.Parent == body && !body.IsDisposed) body.Controls.Remove(page);
            if (page.Button != null) {
                if (!strip.IsDisposed) strip.Items.Remove(page.Button);
                page.Button.Dispose();
                page.Button = null;
            }
            if (SelectedPage == page) {
                SelectedPage = null;
                if (rest.Count > 0) SelectPage(rest[rest.Count - 1]);
            }
            UpdateStrip();
        }

        internal void SelectPage(TabPage page) {
            SelectedPage = page;
            foreach (TabPage p in TabPages) {
                p.Visible = p == page;
                if (p.Button != null) p.Button.Checked = p == page;
            }
        }

        private void RequestClose(TabPage page) {
            TabbedGroups owner = Leaf?.Owner;
            if (owner != null) owner.RequestClose(page);
            else TabPages.Remove(page);
        }

        private void UpdateStrip() {
            strip.Visible = hideTabsMode == HideTabsModes.ShowAlways
                || (hideTabsMode == HideTabsModes.HideUsingLogic && TabPages.Count > 1);
        }
    }

    // A leaf or a sequence inside TabbedGroups. Space shares out the room beyond each group's
    // MinimumSize among the groups of a sequence, in proportion.
    public abstract class TabGroupBase {
        internal TabbedGroups Owner;
        internal abstract Control GroupControl { get; }
        public Size MinimumSize { get; set; }
        public decimal Space { get; set; } = 100m;
    }

    public class TabGroupLeaf : TabGroupBase {
        internal TabGroupLeaf(TabbedGroups owner) {
            Owner = owner;
            TabControl = new TabControl { Leaf = this };
        }

        public TabControl TabControl { get; }
        public TabPageCollection TabPages => TabControl.TabPages;
        internal override Control GroupControl => TabControl;
    }

    public class TabGroupSequence : TabGroupBase {
        private const int Bar = 4;
        private readonly List<TabGroupBase> groups = new List<TabGroupBase>();
        private readonly Panel panel = new Panel();
        private readonly bool isRoot;

        internal TabGroupSequence(TabbedGroups owner, LayoutDirection direction, bool root) {
            Owner = owner;
            Direction = direction;
            isRoot = root;
            panel.BackColor = owner.ResizeBarColor;
            panel.Resize += (s, e) => Reposition();
        }

        internal LayoutDirection Direction { get; set; }
        internal override Control GroupControl => panel;
        public int Count => groups.Count;
        public TabGroupBase this[int index] => groups[index];

        // Removes every group; the root keeps one new leaf when AtLeastOneLeaf is set.
        public void Clear() {
            foreach (TabGroupBase g in groups) panel.Controls.Remove(g.GroupControl);
            groups.Clear();
            if (isRoot && Owner.AtLeastOneLeaf) AddNewLeaf();
            Reposition();
        }

        public TabGroupLeaf AddNewLeaf() => Add(new TabGroupLeaf(Owner));

        public TabGroupSequence AddNewSequence() {
            var other = Direction == LayoutDirection.Horizontal ? LayoutDirection.Vertical : LayoutDirection.Horizontal;
            return Add(new TabGroupSequence(Owner, other, false));
        }

        private T Add<T>(T group) where T : TabGroupBase {
            groups.Add(group);
            panel.Controls.Add(group.GroupControl);
            Reposition();
            return group;
        }

        // Lays the groups out: each gets its minimum along the direction, the rest is shared by Space
        // (evenly when every Space is 0), with a thin bar between groups.
        public void Reposition() {
            if (groups.Count == 0) return;
            panel.BackColor = Owner.ResizeBarColor;
            bool across = Direction == LayoutDirection.Horizontal;
            Rectangle r = panel.ClientRectangle;
            int total = (across ? r.Width : r.Height) - Bar * (groups.Count - 1);
            int mins = 0;
            decimal weights = 0;
            foreach (TabGroupBase g in groups) {
                mins += across ? g.MinimumSize.Width : g.MinimumSize.Height;
                weights += Math.Max(0, g.Space);
            }
            int spare = Math.Max(0, total - mins), pos = 0, given = 0;
            for (int i = 0; i < groups.Count; i++) {
                TabGroupBase g = groups[i];
                int share = i == groups.Count - 1 ? spare - given
                    : (int)(weights > 0 ? spare * Math.Max(0, g.Space) / weights : (decimal)spare / groups.Count);
                given += share;
                int size = (across ? g.MinimumSize.Width : g.MinimumSize.Height) + share;
                g.GroupControl.Bounds = across ? new Rectangle(pos, 0, size, r.Height) : new Rectangle(0, pos, r.Width, size);
                pos += size + Bar;
                (g as TabGroupSequence)?.Reposition();
            }
        }
    }

    // Groups of tab controls side by side or stacked, under RootSequence.
    public class TabbedGroups : Control, ISupportInitialize {
        private bool atLeastOneLeaf;
        private Color resizeBarColor = SystemColors.Control;

        public TabbedGroups() {
            RootSequence = new TabGroupSequence(this, LayoutDirection.Horizontal, true);
            RootSequence.GroupControl.Dock = DockStyle.Fill;
            Controls.Add(RootSequence.GroupControl);
            RootSequence.AddNewLeaf();
        }

        public event PageCloseRequestHandler PageCloseRequest;

        public TabGroupSequence RootSequence { get; }

        public bool AtLeastOneLeaf {
            get { return atLeastOneLeaf; }
            set {
                atLeastOneLeaf = value;
                if (value && RootSequence.Count == 0) RootSequence.AddNewLeaf();
            }
        }

        public LayoutDirection RootDirection {
            get { return RootSequence.Direction; }
            set { RootSequence.Direction = value; RootSequence.Reposition(); }
        }

        public TabGroupLeaf ProminentLeaf { get; set; }

        public Color ResizeBarColor {
            get { return resizeBarColor; }
            set { resizeBarColor = value; RootSequence?.Reposition(); }
        }

        // True stops the user from changing the layout (this stand-in has no dragging).
        public bool LayoutLock { get; set; }

        public void BeginInit() { }
        public void EndInit() { RootSequence.Reposition(); }

        internal void RequestClose(TabPage page) {
            var e = new TGCloseRequestEventArgs(page);
            PageCloseRequest?.Invoke(this, e);
            if (!e.Cancel && page.Owner != null) page.Owner.Remove(page);
        }
    }
}
