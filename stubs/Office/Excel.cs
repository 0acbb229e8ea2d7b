// Stand-in for Microsoft Excel's automation objects (namespace Excel, ProgId "Excel.Application"),
// written from how 003_ControlForms calls them. Cells live in memory (value, formula, number format,
// bold); formulas are kept as text, not worked out. A workbook opened from a file starts as one
// empty sheet: the file is not read.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace Excel {
    public enum XlPasteType { xlPasteAll = -4104 }
    public enum XlPasteSpecialOperation { xlPasteSpecialOperationNone = -4142 }

    [ProgId("Excel.Application")]
    public class Application {
        // Every workbook opened or added in this process, oldest first: how a test finds the sheet
        // the code filled. Not an Excel member.
        public static readonly List<Workbook> OpenedWorkbooks = new List<Workbook>();
        internal readonly List<Workbook> Books = new List<Workbook>();
        internal List<KeyValuePair<(int, int), CellData>> Clipboard;
        internal int ClipRows, ClipCols;
        private bool visible;

        public Application() { Workbooks = new Workbooks(this); }
        public Workbooks Workbooks { get; }
        public bool DisplayAlerts { get; set; } = true;

        // True shows each workbook's first sheet in a plain grid window.
        public bool Visible {
            get => visible;
            set { visible = value; foreach (Workbook b in Books) b.ShowWindow(value); }
        }
    }

    public class Workbooks {
        private readonly Application app;
        internal Workbooks(Application app) { this.app = app; }

        public Workbook Open(string Filename) => New(Filename);
        public Workbook Add(object Template = null) => New("Book" + (app.Books.Count + 1));

        private Workbook New(string name) {
            var book = new Workbook(app, name);
            app.Books.Add(book);
            lock (Application.OpenedWorkbooks) Application.OpenedWorkbooks.Add(book);
            if (app.Visible) book.ShowWindow(true);
            return book;
        }
    }

    public class Workbook {
        internal readonly Application App;
        internal readonly string FullName;
        internal bool Dirty;
        private Form window;
        private DataGridView grid;

        internal Workbook(Application app, string name) {
            App = app;
            FullName = name;
            Worksheets.List.Add(new Worksheet(this, "Sheet1"));
        }

        public Sheets Worksheets { get; } = new Sheets();
        public Sheets Sheets => Worksheets;

        // The window refreshes its grid from a timer while the code writes cells.
        internal void ShowWindow(bool show) {
            if (window == null || window.IsDisposed) {
                if (!show) return;
                window = new Form { Width = 900, Height = 600 };
                grid = new DataGridView { Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false };
                window.Controls.Add(grid);
                var timer = new Timer { Interval = 300, Enabled = true };
                timer.Tick += (s, e) => { if (Dirty) FillGrid(); };
                window.FormClosed += (s, e) => timer.Dispose();
            }
            FillGrid();
            window.Visible = show;
        }

        private void FillGrid() {
            Dirty = false;
            Worksheet ws = Worksheets.List[0];
            window.Text = System.IO.Path.GetFileName(FullName) + " [" + ws.Name + "] - Excel";
            var used = ws.Data.Where(kv => kv.Key.Item1 > 0 && kv.Key.Item2 > 0).ToList();
            int rows = Math.Min(2000, used.Select(kv => kv.Key.Item1).DefaultIfEmpty(0).Max());
            int cols = Math.Max(1, Math.Min(200, used.Select(kv => kv.Key.Item2).DefaultIfEmpty(0).Max()));
            grid.Rows.Clear();
            grid.ColumnCount = cols;
            for (int c = 1; c <= cols; c++) grid.Columns[c - 1].HeaderText = Range.Letters(c);
            if (rows > 0) grid.RowCount = rows;
            for (int r = 0; r < rows; r++) grid.Rows[r].HeaderCell.Value = (r + 1).ToString();
            foreach (var kv in used.Where(kv => kv.Key.Item1 <= rows && kv.Key.Item2 <= cols)) {
                DataGridViewCell cell = grid.Rows[kv.Key.Item1 - 1].Cells[kv.Key.Item2 - 1];
                cell.Value = kv.Value.Formula ?? kv.Value.Value;
                if (ws.Style(kv.Key.Item1, kv.Key.Item2, d => d.Bold) == true)
                    cell.Style.Font = new System.Drawing.Font(grid.Font, FontStyle.Bold);
            }
        }
    }

    public class Sheets {
        internal readonly List<Worksheet> List = new List<Worksheet>();

        // A sheet by number (from 1) or by name (any case).
        public Worksheet this[object Index] => (Index is string name
            ? List.FirstOrDefault(w => string.Equals(w.Name, name, StringComparison.OrdinalIgnoreCase))
            : List.ElementAtOrDefault(Convert.ToInt32(Index) - 1)) ?? throw new ArgumentException("Invalid index: " + Index);
    }

    // What a cell holds. Key (row, 0) holds a whole row's style, (0, column) a whole column's.
    internal class CellData {
        public object Value;
        public string Formula, NumberFormat;
        public bool? Bold;
        public double? Width;
        public CellData Clone() => (CellData)MemberwiseClone();
    }

    public class Worksheet {
        internal const int MaxRow = 1048576, MaxCol = 16384;
        internal readonly Workbook Book;
        internal readonly Dictionary<(int, int), CellData> Data = new Dictionary<(int, int), CellData>();
        internal Range Selected;
        private string name;

        internal Worksheet(Workbook book, string name) { Book = book; this.name = name; }

        public string Name { get => name; set { name = value; Book.Dirty = true; } }

        // Every cell of the sheet; Cells(row, column) is one cell.
        public Range Cells => new Range(this, 1, 1, MaxRow, MaxCol);

        // Range("A1"), Range("A1:B2") or Range(first, last) with addresses or ranges.
        public Range Range(object Cell1, object Cell2 = null) {
            Range a = Cell1 as Range ?? Parse(Convert.ToString(Cell1));
            Range b = Cell2 == null || Cell2 is Missing ? a : Cell2 as Range ?? Parse(Convert.ToString(Cell2));
            return new Range(this, Math.Min(a.R1, b.R1), Math.Min(a.C1, b.C1), Math.Max(a.R2, b.R2), Math.Max(a.C2, b.C2));
        }

        private Range Parse(string address) {
            var ends = address.Replace("$", "").Trim().ToUpperInvariant().Split(':').Select(a => {
                int i = 0, col = 0;
                while (i < a.Length && a[i] >= 'A' && a[i] <= 'Z') col = col * 26 + (a[i++] - 'A' + 1);
                if (col == 0 || !int.TryParse(a.Substring(i), out int row))
                    throw new ArgumentException("Not a cell address: " + a);
                return new Range(this, row, col, row, col);
            }).ToList();
            return Range(ends[0], ends[ends.Count - 1]);
        }

        internal CellData Cell(int r, int c, bool create) =>
            Data.TryGetValue((r, c), out CellData d) || !create ? d : Data[(r, c)] = new CellData();

        // A style of one cell: its own, else its row's, else its column's.
        internal T Style<T>(int r, int c, Func<CellData, T> get) =>
            new[] { (r, c), (r, 0), (0, c) }.Select(k => Cell(k.Item1, k.Item2, false)).Where(d => d != null)
                .Select(get).FirstOrDefault(v => v != null);
    }

    public class Range {
        internal readonly Worksheet Sheet;
        internal readonly int R1, C1, R2, C2;

        internal Range(Worksheet sheet, int r1, int c1, int r2, int c2) {
            if (r1 < 1 || c1 < 1 || r2 > Worksheet.MaxRow || c2 > Worksheet.MaxCol || r2 < r1 || c2 < c1)
                throw new ArgumentException("The range is outside the sheet.");
            Sheet = sheet; R1 = r1; C1 = c1; R2 = r2; C2 = c2;
        }

        internal static string Letters(int c) => c == 0 ? "" : Letters((c - 1) / 26) + (char)('A' + (c - 1) % 26);

        private bool WholeRows => C1 == 1 && C2 == Worksheet.MaxCol;
        private bool WholeColumns => R1 == 1 && R2 == Worksheet.MaxRow;

        // Cells of this range and, for whole rows or columns, their row or column styles.
        private bool Covers((int r, int c) k) =>
            (k.r >= R1 && k.r <= R2 || k.r == 0 && WholeColumns) && (k.c >= C1 && k.c <= C2 || k.c == 0 && WholeRows);

        // Cells(row, column) counted from this range's top left corner; setting it sets that cell's
        // value.
        public object this[object RowIndex, object ColumnIndex] {
            get => Resize(1, 1, RowIndex, ColumnIndex);
            set => Resize(1, 1, RowIndex, ColumnIndex).Value = value;
        }

        public Range Resize(object RowSize, object ColumnSize) => Resize(RowSize, ColumnSize, 1, 1);

        private Range Resize(object rows, object cols, object row, object col) {
            int r = R1 + Convert.ToInt32(row) - 1, c = C1 + Convert.ToInt32(col) - 1;
            return new Range(Sheet, r, c, r + Convert.ToInt32(rows) - 1, c + Convert.ToInt32(cols) - 1);
        }

        public Range EntireRow => new Range(Sheet, R1, 1, R2, Worksheet.MaxCol);
        public Range EntireColumn => new Range(Sheet, 1, C1, Worksheet.MaxRow, C2);
        public void Select() => Sheet.Selected = this;

        // One cell: its value. Several: a 2-D array from (1, 1). Setting a 2-D array fills the range
        // from the array's corner (cells past the array get #N/A); any other value goes into every
        // cell. Text starting with "=" becomes a formula.
        public object Value {
            get {
                if (R1 == R2 && C1 == C2) return Sheet.Cell(R1, C1, false)?.Value;
                var a = Array.CreateInstance(typeof(object), new[] { R2 - R1 + 1, C2 - C1 + 1 }, new[] { 1, 1 });
                for (int r = R1; r <= R2; r++)
                    for (int c = C1; c <= C2; c++) a.SetValue(Sheet.Cell(r, c, false)?.Value, r - R1 + 1, c - C1 + 1);
                return a;
            }
            set {
                var arr = value as Array;
                for (int r = R1; r <= R2; r++)
                    for (int c = C1; c <= C2; c++) {
                        if (arr == null || arr.Rank != 2) { Put(r, c, value); continue; }
                        int i = arr.GetLowerBound(0) + r - R1, j = arr.GetLowerBound(1) + c - C1;
                        Put(r, c, i <= arr.GetUpperBound(0) && j <= arr.GetUpperBound(1) ? arr.GetValue(i, j) : "#N/A");
                    }
                Sheet.Book.Dirty = true;
            }
        }

        private void Put(int r, int c, object v) {
            bool empty = v == null || v is DBNull || v as string == "", formula = v is string s && s.Length > 1 && s[0] == '=';
            CellData d = Sheet.Cell(r, c, !empty);
            if (d == null) return;
            d.Formula = formula ? (string)v : null;
            d.Value = formula || empty ? null : v;
        }

        // The top left cell's formula (or its value as text); setting it sets every cell.
        public object Formula {
            get => Sheet.Cell(R1, C1, false) is CellData d ? d.Formula ?? Convert.ToString(d.Value, CultureInfo.CurrentCulture) : "";
            set { for (int r = R1; r <= R2; r++) for (int c = C1; c <= C2; c++) Put(r, c, value); Sheet.Book.Dirty = true; }
        }

        public object NumberFormat {
            get => Sheet.Style(R1, C1, d => d.NumberFormat) ?? "General";
            set => SetStyle(d => d.NumberFormat = Convert.ToString(value));
        }

        public Font Font => new Font(this);

        // Width of the range's columns, in characters.
        public object ColumnWidth {
            get => Sheet.Cell(0, C1, false)?.Width ?? 8.43;
            set { for (int c = C1; c <= C2; c++) Sheet.Cell(0, c, true).Width = Convert.ToDouble(value); }
        }

        // Whole rows or columns keep the style per row or column (and on the cells they hold);
        // other ranges per cell.
        internal void SetStyle(Action<CellData> set) {
            if (WholeColumns) for (int c = C1; c <= C2; c++) set(Sheet.Cell(0, c, true));
            else if (WholeRows) for (int r = R1; r <= R2; r++) set(Sheet.Cell(r, 0, true));
            else for (int r = R1; r <= R2; r++) for (int c = C1; c <= C2; c++) set(Sheet.Cell(r, c, true));
            if (WholeRows || WholeColumns)
                foreach (var kv in Sheet.Data.Where(kv => kv.Key.Item1 > 0 && kv.Key.Item2 > 0 && Covers(kv.Key))) set(kv.Value);
            Sheet.Book.Dirty = true;
        }

        // Moves a cell key; a row or column style key (0) stays 0.
        private static (int, int) Shift((int r, int c) k, int dr, int dc) => (k.r == 0 ? 0 : k.r + dr, k.c == 0 ? 0 : k.c + dc);

        // Copies the range's cells as they are now, for a later PasteSpecial.
        public void Copy() {
            Application app = Sheet.Book.App;
            app.ClipRows = R2 - R1 + 1;
            app.ClipCols = C2 - C1 + 1;
            app.Clipboard = Sheet.Data.Where(kv => Covers(kv.Key))
                .Select(kv => new KeyValuePair<(int, int), CellData>(Shift(kv.Key, 1 - R1, 1 - C1), kv.Value.Clone())).ToList();
        }

        // Pastes the last copied cells (values, formulas and formats) at this range's top left
        // corner, replacing what was in the area they cover.
        public void PasteSpecial(XlPasteType Paste = XlPasteType.xlPasteAll,
            XlPasteSpecialOperation Operation = XlPasteSpecialOperation.xlPasteSpecialOperationNone,
            object SkipBlanks = null, object Transpose = null) {
            Application app = Sheet.Book.App;
            if (app.Clipboard == null) throw new InvalidOperationException("Nothing has been copied.");
            Range area = Resize(app.ClipRows, app.ClipCols);
            foreach (var key in Sheet.Data.Keys.Where(area.Covers).ToList()) Sheet.Data.Remove(key);
            foreach (var kv in app.Clipboard)
                Sheet.Data[Shift(kv.Key, R1 - 1, C1 - 1)] = kv.Value.Clone();
            Sheet.Book.Dirty = true;
        }
    }

    public class Font {
        private readonly Range range;
        internal Font(Range range) { this.range = range; }
        public bool Bold {
            get => range.Sheet.Style(range.R1, range.C1, d => d.Bold) ?? false;
            set => range.SetStyle(d => d.Bold = value);
        }
    }
}
