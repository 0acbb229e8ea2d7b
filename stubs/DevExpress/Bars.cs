// Stand-in for DevExpress XtraBars (bar items and the ribbon) and DevExpress.Utils (super tips,
// appearances): a plain WinForms replacement written from this project's callers.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors.Repository;

namespace DevExpress
{
    /// <summary>The collections the designers fill: Add, AddRange, Clear; tells its owner of changes.</summary>
    public class ItemCollection<T> : Collection<T>
    {
        readonly Action<T> added;
        readonly Action changed;

        internal ItemCollection(Action<T> added = null, Action changed = null)
        {
            this.added = added;
            this.changed = changed;
        }

        public void AddRange(T[] items)
        {
            foreach (var item in items) Add(item);
        }

        protected override void InsertItem(int index, T item)
        {
            base.InsertItem(index, item);
            added?.Invoke(item);
            changed?.Invoke();
        }

        protected override void SetItem(int index, T item)
        {
            base.SetItem(index, item);
            added?.Invoke(item);
            changed?.Invoke();
        }

        protected override void RemoveItem(int index)
        {
            base.RemoveItem(index);
            changed?.Invoke();
        }

        protected override void ClearItems()
        {
            base.ClearItems();
            changed?.Invoke();
        }
    }
}

namespace DevExpress.Utils
{
    public class SuperToolTip
    {
        public ItemCollection<ToolTipItem> Items { get; } = new ItemCollection<ToolTipItem>();

        /// <summary>
        /// In this stub a super tip becomes a plain WinForms ToolTip whose text is its items' Text
        /// joined by line breaks, whereas DevExpress draws a formatted super tip.
        /// </summary>
        internal string JoinedText() { return string.Join(Environment.NewLine, Items.Select(i => i.Text)); }
    }

    public class ToolTipItem
    {
        public string Text { get; set; }
    }

    public class AppearanceObject
    {
        public Color BackColor { get; set; }
        public AppearanceOptions Options { get; } = new AppearanceOptions();
    }

    public class AppearanceOptions
    {
        public bool UseBackColor { get; set; }
    }
}

namespace DevExpress.XtraBars
{
    public delegate void ItemClickEventHandler(object sender, ItemClickEventArgs e);

    public class ItemClickEventArgs : EventArgs
    {
        public ItemClickEventArgs(BarItem item) { Item = item; }

        public BarItem Item { get; }
    }

    public enum CheckBoxVisibility { None, BeforeText }

    public class BarItemImageOptions
    {
        public Image Image { get; set; }
        public Image LargeImage { get; set; }
    }

    /// <summary>Base of the ribbon's items. Each shown link of the item has a view control.</summary>
    public abstract class BarItem
    {
        string caption = "";
        bool enabled = true;
        internal RibbonControl Owner;
        internal readonly List<Control> Views = new List<Control>();

        public string Caption
        {
            get { return caption; }
            set { caption = value ?? ""; RefreshViews(); }
        }

        public int Id { get; set; }
        public string Name { get; set; }
        public BarItemImageOptions ImageOptions { get; } = new BarItemImageOptions();
        public Utils.SuperToolTip SuperTip { get; set; }

        public bool Enabled
        {
            get { return enabled; }
            set { enabled = value; RefreshViews(); }
        }

        internal abstract Control CreateView(Font font, int labelWidth);

        /// <summary>Width of a caption written beside an editor (edit items only).</summary>
        internal virtual int LabelWidth(Font font) { return 0; }

        internal virtual void ShowState(Control view)
        {
            view.Text = caption;
            view.Enabled = enabled;
        }

        internal void RefreshViews()
        {
            foreach (var view in Views)
                if (!view.IsDisposed) ShowState(view);
        }
    }

    public class BarButtonItem : BarItem
    {
        /// <summary>
        /// Only stored in this stub: a button never stays pressed or joins a radio group, while in
        /// DevExpress these settings make check-style buttons act as a group.
        /// </summary>
        public bool AllowAllUp { get; set; }
        public int GroupIndex { get; set; }

        public event ItemClickEventHandler ItemClick;

        /// <summary>Raises ItemClick at once; a handler may click other items meanwhile.</summary>
        public void PerformClick() { ItemClick?.Invoke(this, new ItemClickEventArgs(this)); }

        internal override Control CreateView(Font font, int labelWidth)
        {
            var image = ImageOptions.Image ?? ImageOptions.LargeImage;
            if (image != null && image.Height > 20) image = new Bitmap(image, 16, 16);
            var button = new Button
            {
                FlatStyle = FlatStyle.Flat,
                Image = image,
                ImageAlign = ContentAlignment.MiddleLeft,
                TextAlign = ContentAlignment.MiddleLeft,
                TextImageRelation = TextImageRelation.ImageBeforeText,
            };
            button.FlatAppearance.BorderSize = 0;
            int imageWidth = image == null ? 0 : image.Width + 6;
            button.Size = new Size(TextRenderer.MeasureText(Caption, font).Width + imageWidth + 16, RibbonControl.RowHeight - 2);
            button.Click += delegate { if (Enabled) PerformClick(); };
            return button;
        }
    }

    public class BarCheckItem : BarItem
    {
        bool isChecked;

        public bool AllowAllUp { get; set; }
        public int GroupIndex { get; set; }
        /// <summary>
        /// Only stored in this stub: every check item is shown as a CheckBox with its box, while
        /// DevExpress draws the box only when this is BeforeText.
        /// </summary>
        public CheckBoxVisibility CheckBoxVisibility { get; set; }

        /// <summary>Raised on every change of Checked, in code or by a click, with Checked already new.</summary>
        public event ItemClickEventHandler CheckedChanged;

        public bool BindableChecked
        {
            get { return Checked; }
            set { Checked = value; }
        }

        /// <summary>Stores the new state, unchecks the others of its radio group (GroupIndex
        /// non-zero, same ribbon), then raises its own CheckedChanged.</summary>
        public bool Checked
        {
            get { return isChecked; }
            set
            {
                if (isChecked == value) return;
                isChecked = value;
                RefreshViews();
                if (value && GroupIndex != 0 && Owner != null)
                {
                    foreach (var other in Owner.Items.OfType<BarCheckItem>().ToList())
                        if (other != this && other.GroupIndex == GroupIndex) other.Checked = false;
                }
                CheckedChanged?.Invoke(this, new ItemClickEventArgs(this));
            }
        }

        /// <summary>A user's click: checks an unchecked item; unchecks a checked one only when it is
        /// ungrouped or its group allows all up.</summary>
        internal void UserClick()
        {
            if (!Enabled) return;
            if (!isChecked) Checked = true;
            else if (GroupIndex == 0 || AllowAllUp) Checked = false;
        }

        internal override Control CreateView(Font font, int labelWidth)
        {
            var box = new CheckBox { AutoCheck = false };
            box.Size = new Size(TextRenderer.MeasureText(Caption, font).Width + 24, RibbonControl.RowHeight - 2);
            box.Click += delegate { UserClick(); };
            return box;
        }

        internal override void ShowState(Control view)
        {
            base.ShowState(view);
            ((CheckBox)view).Checked = isChecked;
        }
    }

    /// <summary>An item hosting an editor made by its repository item (a DateTimePicker for a date
    /// edit, a ComboBox for a combo box), with its caption written in front.</summary>
    public class BarEditItem : BarItem
    {
        object editValue;

        /// <summary>True while the item writes to its editors, so their change events are ignored.</summary>
        internal bool Updating;

        public RepositoryItem Edit { get; set; }
        public int EditWidth { get; set; } = 100;

        public event EventHandler EditValueChanged;

        /// <summary>Keeps exactly what is assigned; raises EditValueChanged when the value changes.</summary>
        public object EditValue
        {
            get { return editValue; }
            set
            {
                if (Equals(editValue, value)) return;
                editValue = value;
                RefreshViews();
                EditValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        /// <summary>A value picked by the user in an editor.</summary>
        internal void UserSetValue(object value)
        {
            if (!Updating) EditValue = value;
        }

        internal override int LabelWidth(Font font)
        {
            return Caption.Length == 0 ? 0 : TextRenderer.MeasureText(Caption, font).Width;
        }

        internal override Control CreateView(Font font, int labelWidth)
        {
            int height = RibbonControl.RowHeight - 2;
            var panel = new Panel { Size = new Size(labelWidth + 4 + EditWidth, height) };
            panel.Controls.Add(new Label { AutoSize = false, TextAlign = ContentAlignment.MiddleLeft, Bounds = new Rectangle(0, 0, labelWidth, height) });
            var editor = Edit?.CreateEditor(this);
            if (editor != null)
            {
                editor.Bounds = new Rectangle(labelWidth + 4, 1, EditWidth, editor.Height);
                panel.Controls.Add(editor);
            }
            return panel;
        }

        internal override void ShowState(Control view)
        {
            view.Enabled = Enabled;
            view.Controls[0].Text = Caption;
            if (view.Controls.Count < 2) return;
            bool was = Updating;
            Updating = true;
            try { Edit.Show(view.Controls[1], editValue); }
            finally { Updating = was; }
        }
    }
}

namespace DevExpress.XtraBars.Ribbon
{
    /// <summary>The ribbon: a control docked Top holding a TabControl, one tab per page; each page
    /// shows its groups left to right as group boxes, items in columns of three rows.</summary>
    public class RibbonControl : Control, ISupportInitialize
    {
        internal const int RowHeight = 26, Rows = 3, GroupTop = 18;
        readonly TabControl tabs = new TabControl { Dock = DockStyle.Fill };
        readonly List<BarItem> shown = new List<BarItem>();
        ToolTip tips;
        bool initializing, built;

        public RibbonControl()
        {
            Dock = DockStyle.Top;
            Height = 150;
            Items = new ItemCollection<BarItem>(item => item.Owner = this);
            Pages = new ItemCollection<RibbonPage>(page => page.Ribbon = this, StructureChanged);
            RepositoryItems = new ItemCollection<RepositoryItem>();
            Controls.Add(tabs);
        }

        /// <summary>
        /// Plain button items in this stub, shown only if a caller links them into a group; in
        /// DevExpress these are the ribbon's own expand/collapse button and search box.
        /// </summary>
        public BarItem ExpandCollapseItem { get; } = new BarButtonItem();
        public BarItem SearchEditItem { get; } = new BarButtonItem();
        public ItemCollection<BarItem> Items { get; }
        public int MaxItemId { get; set; }
        public ItemCollection<RibbonPage> Pages { get; }
        public ItemCollection<RepositoryItem> RepositoryItems { get; }

        public void BeginInit() { initializing = true; }

        public void EndInit()
        {
            initializing = false;
            Build();
        }

        internal void StructureChanged()
        {
            if (built && !initializing) Build();
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            if (!built) Build();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) tips?.Dispose();
            base.Dispose(disposing);
        }

        void Build()
        {
            built = true;
            foreach (var item in shown) item.Views.Clear();
            shown.Clear();
            var old = tabs.TabPages.Cast<TabPage>().ToList();
            tabs.TabPages.Clear();
            foreach (var page in old) page.Dispose();
            foreach (var page in Pages)
            {
                page.Tab = new TabPage(page.Text);
                foreach (var group in page.Groups)
                {
                    group.Box = BuildGroup(group);
                    page.Tab.Controls.Add(group.Box);
                }
                page.LayoutGroups();
                tabs.TabPages.Add(page.Tab);
            }
        }

        GroupBox BuildGroup(RibbonPageGroup group)
        {
            var box = new GroupBox { Text = group.Text };
            var columns = new List<List<BarItem>>();
            var separators = new List<bool>();
            foreach (var link in group.ItemLinks.Links)
            {
                if (link.Value || columns.Count == 0 || columns[columns.Count - 1].Count == Rows)
                {
                    columns.Add(new List<BarItem>());
                    separators.Add(link.Value);
                }
                columns[columns.Count - 1].Add(link.Key);
            }
            int x = 6;
            for (int c = 0; c < columns.Count; c++)
            {
                if (separators[c])
                {
                    box.Controls.Add(new Label { AutoSize = false, BorderStyle = BorderStyle.Fixed3D, Bounds = new Rectangle(x, GroupTop, 2, Rows * RowHeight) });
                    x += 8;
                }
                int labelWidth = columns[c].Max(item => item.LabelWidth(Font)), width = 0, y = GroupTop;
                foreach (var item in columns[c])
                {
                    var view = item.CreateView(Font, labelWidth);
                    view.Location = new Point(x, y);
                    y += RowHeight;
                    width = Math.Max(width, view.Width);
                    item.Views.Add(view);
                    shown.Add(item);
                    item.ShowState(view);
                    if (item.SuperTip != null)
                    {
                        if (tips == null) tips = new ToolTip();
                        tips.SetToolTip(view, item.SuperTip.JoinedText());
                    }
                    box.Controls.Add(view);
                }
                x += width + 6;
            }
            box.Size = new Size(Math.Max(x, TextRenderer.MeasureText(group.Text, Font).Width + 16), GroupTop + Rows * RowHeight + 4);
            return box;
        }
    }

    public class RibbonPage
    {
        string text = "";
        internal RibbonControl Ribbon;
        internal TabPage Tab;

        public RibbonPage()
        {
            Groups = new ItemCollection<RibbonPageGroup>(group => group.Page = this, () => Ribbon?.StructureChanged());
        }

        public ItemCollection<RibbonPageGroup> Groups { get; }
        public string Name { get; set; }

        public string Text
        {
            get { return text; }
            set
            {
                text = value ?? "";
                if (Tab != null) Tab.Text = text;
            }
        }

        /// <summary>Places the visible groups left to right in AddRange order.</summary>
        internal void LayoutGroups()
        {
            int x = 2;
            foreach (var group in Groups)
            {
                if (group.Box == null) continue;
                group.Box.Visible = group.Visible;
                if (!group.Visible) continue;
                group.Box.Location = new Point(x, 2);
                x += group.Box.Width + 2;
            }
        }
    }

    public class RibbonPageGroup
    {
        string text = "";
        bool visible = true;
        internal RibbonPage Page;
        internal GroupBox Box;

        public RibbonPageGroup() { ItemLinks = new BarItemLinkCollection(this); }

        public BarItemLinkCollection ItemLinks { get; }
        public string Name { get; set; }

        public string Text
        {
            get { return text; }
            set
            {
                text = value ?? "";
                if (Box != null) Box.Text = text;
            }
        }

        public bool Visible
        {
            get { return visible; }
            set
            {
                visible = value;
                Page?.LayoutGroups();
            }
        }
    }

    public class BarItemLinkCollection
    {
        readonly RibbonPageGroup group;

        /// <summary>The linked items in order, each with its beginGroup flag.</summary>
        internal readonly List<KeyValuePair<BarItem, bool>> Links = new List<KeyValuePair<BarItem, bool>>();

        internal BarItemLinkCollection(RibbonPageGroup group) { this.group = group; }

        public void Add(BarItem item) { Add(item, false); }

        /// <summary>beginGroup True puts a separator before the item.</summary>
        public void Add(BarItem item, bool beginGroup)
        {
            Links.Add(new KeyValuePair<BarItem, bool>(item, beginGroup));
            group.Page?.Ribbon?.StructureChanged();
        }
    }
}
