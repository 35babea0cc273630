// Stand-in for outside code, written for this project: the few members of Excel's interop that
// the service summary export calls. Excel itself is not here, so a worksheet keeps its cells in
// memory, and a visible Application shows the active sheet in a window with a grid that follows
// the writes (values, bold cells, auto-fitted column widths).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Microsoft.Office.Interop.Excel
{
    public class Application
    {
        SheetWindow window_;
        internal Worksheet Shown;

        public Application() { Workbooks = new Workbooks(this); }

        public Workbooks Workbooks { get; }

        /// <summary>Making the application visible shows the active sheet in a non-modal window.</summary>
        public bool Visible
        {
            get { return window_ != null && window_.Visible; }
            set
            {
                if (!value) { window_?.Hide(); return; }
                if (window_ == null || window_.IsDisposed) window_ = new SheetWindow();
                window_.Bind(Shown);
                window_.Show();
            }
        }

        internal void Activate(Worksheet sheet)
        {
            Shown = sheet;
            if (window_ != null && !window_.IsDisposed) window_.Bind(sheet);
        }
    }

    public class Workbooks
    {
        readonly Application app_;
        readonly List<Workbook> books_ = new List<Workbook>();
        internal Workbooks(Application app) { app_ = app; }

        public Workbook Add()
        {
            var book = new Workbook("Book" + (books_.Count + 1));
            books_.Add(book);
            app_.Activate(book.Sheet);
            return book;
        }
    }

    public class Workbook
    {
        internal readonly string Name;
        internal readonly Worksheet Sheet = new Worksheet();
        internal Workbook(string name) { Name = name; Sheet.Book = this; }

        public object ActiveSheet { get { return Sheet; } }
    }

    public class Worksheet
    {
        internal const int MaxRows = 1048576, MaxColumns = 16384;
        internal Workbook Book;
        internal readonly Dictionary<(int, int), object> Values = new Dictionary<(int, int), object>();
        internal readonly List<Range> BoldRanges = new List<Range>();
        internal readonly List<KeyValuePair<Range, object>> Formats = new List<KeyValuePair<Range, object>>();
        /// <summary>Raised with the range whose values, fonts or widths changed.</summary>
        internal event Action<Range, bool> Changed;

        public Worksheet() { Cells = new Range(this, 1, 1, MaxRows, MaxColumns); }

        /// <summary>All cells; Cells[row, column] is 1-based.</summary>
        public Range Cells { get; }

        /// <summary>The rectangle between two cells named like "A1" and "Q1".</summary>
        public Range get_Range(object cell1, object cell2 = null)
        {
            var a = Parse(Convert.ToString(cell1));
            var b = cell2 == null ? a : Parse(Convert.ToString(cell2));
            return new Range(this, Math.Min(a.Item1, b.Item1), Math.Min(a.Item2, b.Item2), Math.Max(a.Item1, b.Item1), Math.Max(a.Item2, b.Item2));
        }

        static (int, int) Parse(string name)
        {
            int col = 0, i = 0;
            name = name.Trim().ToUpperInvariant().Replace("$", "");
            for (; i < name.Length && char.IsLetter(name[i]); i++) col = col * 26 + name[i] - 'A' + 1;
            if (col == 0 || !int.TryParse(name.Substring(i), out int row) || row < 1) throw new ArgumentException("Bad cell name: " + name);
            return (row, col);
        }

        internal bool IsBold(int row, int col) { return BoldRanges.Exists(r => r.Contains(row, col)); }
        internal void Raise(Range range, bool autoFit = false) { Changed?.Invoke(range, autoFit); }
    }

    public class Range
    {
        internal readonly Worksheet Sheet;
        internal readonly int Row1, Col1, Row2, Col2;
        internal Range(Worksheet sheet, int row1, int col1, int row2, int col2) { Sheet = sheet; Row1 = row1; Col1 = col1; Row2 = row2; Col2 = col2; }

        /// <summary>The value of a cell, 1-based from the range's top left corner.</summary>
        public object this[int row, int column]
        {
            get { return Sheet.Values.TryGetValue((Row1 + row - 1, Col1 + column - 1), out object v) ? v : null; }
            set
            {
                int r = Row1 + row - 1, c = Col1 + column - 1;
                if (row < 1 || column < 1 || r > Worksheet.MaxRows || c > Worksheet.MaxColumns) throw new ArgumentOutOfRangeException();
                if (value == null) Sheet.Values.Remove((r, c)); else Sheet.Values[(r, c)] = value;
                Sheet.Raise(new Range(Sheet, r, c, r, c));
            }
        }

        public Font Font { get { return new Font(this); } }

        /// <summary>Whole columns of the range's columns.</summary>
        public Range EntireColumn { get { return new Range(Sheet, 1, Col1, Worksheet.MaxRows, Col2); } }

        /// <summary>Kept with the range ("@" is text). Values are always kept as written, so no
        /// format changes a value here.</summary>
        public object NumberFormat
        {
            get { var f = Sheet.Formats.FindLast(p => p.Key.Contains(Row1, Col1)); return f.Key == null ? "General" : f.Value; }
            set { Sheet.Formats.Add(new KeyValuePair<Range, object>(this, value)); }
        }

        /// <summary>Fits the widths of the range's columns to their contents.</summary>
        public object AutoFit() { Sheet.Raise(this, true); return true; }

        internal bool Contains(int row, int col) { return row >= Row1 && row <= Row2 && col >= Col1 && col <= Col2; }
    }

    public class Font
    {
        readonly Range range_;
        internal Font(Range range) { range_ = range; }

        public bool Bold
        {
            get { return range_.Sheet.IsBold(range_.Row1, range_.Col1); }
            set
            {
                if (value) range_.Sheet.BoldRanges.Add(range_);
                else range_.Sheet.BoldRanges.RemoveAll(r => r.Row1 >= range_.Row1 && r.Row2 <= range_.Row2 && r.Col1 >= range_.Col1 && r.Col2 <= range_.Col2);
                range_.Sheet.Raise(range_);
            }
        }
    }

    /// <summary>The window of a visible Application: one grid showing the sheet's used cells.</summary>
    class SheetWindow : Form
    {
        readonly DataGridView grid_ = new DataGridView
        {
            Dock = DockStyle.Fill, AllowUserToAddRows = false, ReadOnly = true,
            RowHeadersWidth = 50, AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        };
        System.Drawing.Font bold_;
        Worksheet sheet_;

        public SheetWindow()
        {
            Text = "Excel";
            Size = new Size(900, 500);
            Controls.Add(grid_);
            bold_ = new System.Drawing.Font(grid_.Font, FontStyle.Bold);
            FormClosed += (s, e) => Bind(null);
        }

        public void Bind(Worksheet sheet)
        {
            if (sheet_ != null) sheet_.Changed -= OnChanged;
            sheet_ = sheet;
            grid_.Rows.Clear();
            grid_.Columns.Clear();
            if (sheet == null) return;
            Text = sheet.Book.Name + " - Excel";
            sheet.Changed += OnChanged;
            foreach (var cell in sheet.Values.Keys) OnChanged(new Range(sheet, cell.Item1, cell.Item2, cell.Item1, cell.Item2), false);
        }

        void OnChanged(Range range, bool autoFit)
        {
            if (range.Row1 == range.Row2 && range.Col1 == range.Col2) Grow(range.Row1, range.Col1);
            int rows = Math.Min(range.Row2, grid_.RowCount), cols = Math.Min(range.Col2, grid_.ColumnCount);
            for (int r = range.Row1; r <= rows; r++)
                for (int c = range.Col1; c <= cols; c++)
                {
                    var cell = grid_.Rows[r - 1].Cells[c - 1];
                    cell.Value = sheet_.Cells[r, c];
                    cell.Style.Font = sheet_.IsBold(r, c) ? bold_ : null;
                }
            if (autoFit)
                for (int c = range.Col1; c <= cols; c++) grid_.AutoResizeColumn(c - 1, DataGridViewAutoSizeColumnMode.AllCells);
        }

        void Grow(int rows, int cols)
        {
            while (grid_.ColumnCount < cols)
            {
                int n = grid_.ColumnCount + 1;
                string name = "";
                for (; n > 0; n = (n - 1) / 26) name = (char)('A' + (n - 1) % 26) + name;
                grid_.Columns.Add(name, name);
                grid_.Columns[grid_.ColumnCount - 1].SortMode = DataGridViewColumnSortMode.NotSortable;
            }
            for (int r = grid_.RowCount; r < rows; r++) grid_.Rows[grid_.Rows.Add()].HeaderCell.Value = (r + 1).ToString();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) bold_.Dispose();
            base.Dispose(disposing);
        }
    }
}
