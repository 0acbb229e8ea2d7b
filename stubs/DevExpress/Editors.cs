// Stand-in for DevExpress XtraEditors (repository items, editor buttons, tile elements) and the
// XtraBars tile bar: a plain WinForms replacement written from this project's callers.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Navigation;
using DevExpress.XtraEditors.Controls;

namespace DevExpress.XtraEditors.Controls
{
    public enum ButtonPredefines { Combo }

    /// <summary>A button of an editor; the hosted WinForms editors bring their own.</summary>
    public class EditorButton
    {
        /// <summary>
        /// The kind is ignored in this stub, so the button keeps no kind at all; DevExpress sets
        /// the new button's Kind from it.
        /// </summary>
        public EditorButton(ButtonPredefines kind) { }
    }
}

namespace DevExpress.XtraEditors.Repository
{
    /// <summary>Settings of an editor; makes the control a BarEditItem hosts.</summary>
    public class RepositoryItem : ISupportInitialize
    {
        public bool AutoHeight { get; set; } = true;
        public string Name { get; set; }
        public ItemCollection<EditorButton> Buttons { get; } = new ItemCollection<EditorButton>();

        public void BeginInit() { }

        public void EndInit() { }

        internal virtual Control CreateEditor(BarEditItem owner) { return null; }

        /// <summary>Shows value in the editor (called with owner.Updating set).</summary>
        internal virtual void Show(Control editor, object value) { }
    }

    /// <summary>A ComboBox; a pick from the list (or typed text, on Enter or leaving) sets the item's
    /// EditValue to the text. The list follows Items as they change.</summary>
    public class RepositoryItemComboBox : RepositoryItem
    {
        readonly List<KeyValuePair<ComboBox, BarEditItem>> editors = new List<KeyValuePair<ComboBox, BarEditItem>>();

        public RepositoryItemComboBox() { Items = new ItemCollection<object>(null, RefreshEditors); }

        public ItemCollection<object> Items { get; }

        internal override Control CreateEditor(BarEditItem owner)
        {
            var combo = new ComboBox { DropDownStyle = ComboBoxStyle.DropDown };
            combo.Items.AddRange(Items.ToArray());
            combo.SelectedIndexChanged += delegate
            {
                // EditValue becomes the item's text here; a DevExpress combo box editor gives the
                // picked item object itself, so non-string items compare differently.
                if (combo.SelectedIndex >= 0) owner.UserSetValue(combo.SelectedItem.ToString());
            };
            combo.KeyDown += (sender, e) => { if (e.KeyCode == Keys.Enter) Commit(combo, owner); };
            combo.Leave += delegate { Commit(combo, owner); };
            editors.RemoveAll(pair => pair.Key.IsDisposed);
            editors.Add(new KeyValuePair<ComboBox, BarEditItem>(combo, owner));
            return combo;
        }

        static void Commit(ComboBox combo, BarEditItem owner)
        {
            if (combo.Text != (owner.EditValue?.ToString() ?? "")) owner.UserSetValue(combo.Text);
        }

        internal override void Show(Control editor, object value)
        {
            var combo = (ComboBox)editor;
            string text = value?.ToString() ?? "";
            combo.SelectedIndex = combo.Items.IndexOf(text);
            combo.Text = text;
        }

        void RefreshEditors()
        {
            editors.RemoveAll(pair => pair.Key.IsDisposed);
            foreach (var pair in editors)
            {
                bool was = pair.Value.Updating;
                pair.Value.Updating = true;
                try
                {
                    pair.Key.Items.Clear();
                    pair.Key.Items.AddRange(Items.ToArray());
                    Show(pair.Key, pair.Value.EditValue);
                }
                finally { pair.Value.Updating = was; }
            }
        }
    }

    /// <summary>A DateTimePicker; a pick sets the item's EditValue to the Date. A Date or a date
    /// string is shown; anything else shows blank.</summary>
    public class RepositoryItemDateEdit : RepositoryItem
    {
        const string DateFormat = "dd MMM yyyy";

        public RepositoryItem CalendarTimeProperties { get; } = new RepositoryItem();

        internal override Control CreateEditor(BarEditItem owner)
        {
            var picker = new DateTimePicker { Format = DateTimePickerFormat.Custom, CustomFormat = DateFormat };
            picker.ValueChanged += delegate { owner.UserSetValue(picker.Value.Date); };
            return picker;
        }

        internal override void Show(Control editor, object value)
        {
            var picker = (DateTimePicker)editor;
            DateTime date;
            if (value is DateTime) date = (DateTime)value;
            else if (value == null || !DateTime.TryParse(value.ToString(), out date))
            {
                picker.CustomFormat = " ";
                return;
            }
            picker.CustomFormat = DateFormat;
            if (date >= picker.MinDate && date <= picker.MaxDate) picker.Value = date;
        }
    }
}

namespace DevExpress.XtraEditors
{
    public delegate void TileItemClickEventHandler(object sender, TileItemEventArgs e);

    public class TileItemEventArgs : EventArgs
    {
        public TileItemEventArgs(TileBarItem item) { Item = item; }

        public TileBarItem Item { get; }
    }

    public enum TileControlScrollMode { Default, ScrollButtons }

    public enum TileItemContentAlignment { Default, MiddleCenter }

    public class TileItemAppearances
    {
        public AppearanceObject Normal { get; } = new AppearanceObject();
    }

    public class TileItemElementImageOptions
    {
        public Image Image { get; set; }
        public TileItemContentAlignment ImageAlignment { get; set; }
    }

    /// <summary>Image and text shown on a tile, both centred.</summary>
    public class TileItemElement
    {
        public TileItemAppearances Appearance { get; } = new TileItemAppearances();
        public TileItemElementImageOptions ImageOptions { get; } = new TileItemElementImageOptions();
        public string Text { get; set; }
    }

    /// <summary>An empty tile area (the form lays a TileBar over it).</summary>
    public class TileControl : Control
    {
        /// <summary>
        /// MaxId and Orientation are only stored: this stub's TileControl holds and draws no tiles,
        /// unlike DevExpress, whose TileControl lays out and draws its tile groups.
        /// </summary>
        public int MaxId { get; set; }
        public Orientation Orientation { get; set; }
    }
}

namespace DevExpress.XtraBars.Navigation
{
    public enum TileBarItemSize { Default, Medium }

    public class TileBarDropDownOptions
    {
        public Color BeakColor { get; set; }
    }

    /// <summary>A strip of tiles drawn in order (top to bottom when Vertical, else left to right);
    /// a click on a tile raises its ItemClick.</summary>
    public class TileBar : Control
    {
        /// <summary>
        /// Every tile gets one size whatever its ItemSize: when Vertical, the bar's width less 8 by
        /// 64 high; otherwise 128 wide by the bar's height less 8. In DevExpress, ItemSize changes
        /// a tile's size.
        /// </summary>
        const int Gap = 4, TileLength = 64;
        readonly ToolTip tips = new ToolTip();
        TileBarItem hovered;

        public TileBar()
        {
            SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
            Groups = new ItemCollection<TileBarGroup>(group => group.Bar = this, Invalidate);
        }

        public XtraEditors.TileItemAppearances AppearanceItem { get; } = new XtraEditors.TileItemAppearances();
        public TileBarDropDownOptions DropDownOptions { get; } = new TileBarDropDownOptions();
        public ItemCollection<TileBarGroup> Groups { get; }
        public int MaxId { get; set; }
        public Orientation Orientation { get; set; }
        /// <summary>
        /// Only stored in this stub: tiles past the bar's edge are cut off with no scrolling,
        /// whereas DevExpress shows scroll buttons when this is ScrollButtons.
        /// </summary>
        public XtraEditors.TileControlScrollMode ScrollMode { get; set; }

        IEnumerable<KeyValuePair<TileBarItem, Rectangle>> Tiles()
        {
            int at = Gap;
            foreach (var item in Groups.SelectMany(group => group.Items))
            {
                yield return new KeyValuePair<TileBarItem, Rectangle>(item, Orientation == Orientation.Vertical
                    ? new Rectangle(Gap, at, ClientSize.Width - 2 * Gap, TileLength)
                    : new Rectangle(at, Gap, TileLength * 2, ClientSize.Height - 2 * Gap));
                at += (Orientation == Orientation.Vertical ? TileLength : TileLength * 2) + Gap;
            }
        }

        TileBarItem ItemAt(Point point)
        {
            return Tiles().Where(tile => tile.Value.Contains(point)).Select(tile => tile.Key).FirstOrDefault();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            foreach (var tile in Tiles())
            {
                var item = tile.Key;
                var rect = tile.Value;
                var back = item.AppearanceItem.Normal.Options.UseBackColor ? item.AppearanceItem.Normal.BackColor
                    : AppearanceItem.Normal.Options.UseBackColor ? AppearanceItem.Normal.BackColor : BackColor;
                using (var brush = new SolidBrush(back)) e.Graphics.FillRectangle(brush, rect);
                foreach (var element in item.Elements)
                {
                    if (element.Appearance.Normal.Options.UseBackColor)
                        using (var brush = new SolidBrush(element.Appearance.Normal.BackColor)) e.Graphics.FillRectangle(brush, Rectangle.Inflate(rect, -2, -2));
                    var image = element.ImageOptions.Image;
                    if (image != null)
                        e.Graphics.DrawImage(image, rect.X + (rect.Width - image.Width) / 2, rect.Y + (rect.Height - image.Height) / 2, image.Width, image.Height);
                    // Text is always drawn white at the bottom centre, and ImageAlignment is
                    // ignored, whereas DevExpress places elements by their alignment and
                    // appearance settings.
                    if (!string.IsNullOrEmpty(element.Text))
                        TextRenderer.DrawText(e.Graphics, element.Text, Font, rect, Color.White, TextFormatFlags.HorizontalCenter | TextFormatFlags.Bottom);
                }
                ControlPaint.DrawBorder(e.Graphics, rect, item == hovered ? Color.White : ControlPaint.Light(back), ButtonBorderStyle.Solid);
            }
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            ItemAt(e.Location)?.PerformItemClick();
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            var item = ItemAt(e.Location);
            if (item == hovered) return;
            hovered = item;
            tips.SetToolTip(this, item?.SuperTip?.JoinedText() ?? "");
            Invalidate();
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            hovered = null;
            Invalidate();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) tips.Dispose();
            base.Dispose(disposing);
        }
    }

    public class TileBarGroup
    {
        internal TileBar Bar;

        public TileBarGroup() { Items = new ItemCollection<TileBarItem>(null, () => Bar?.Invalidate()); }

        public ItemCollection<TileBarItem> Items { get; }
        public string Name { get; set; }
    }

    public class TileBarItem
    {
        public XtraEditors.TileItemAppearances AppearanceItem { get; } = new XtraEditors.TileItemAppearances();
        public TileBarDropDownOptions DropDownOptions { get; } = new TileBarDropDownOptions();
        public ItemCollection<XtraEditors.TileItemElement> Elements { get; } = new ItemCollection<XtraEditors.TileItemElement>();
        public int Id { get; set; }
        public TileBarItemSize ItemSize { get; set; }
        public string Name { get; set; }
        public SuperToolTip SuperTip { get; set; }

        public event XtraEditors.TileItemClickEventHandler ItemClick;

        public void PerformItemClick() { ItemClick?.Invoke(this, new XtraEditors.TileItemEventArgs(this)); }
    }
}
