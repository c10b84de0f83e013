// Stand-in for FlexCell.Grid (with its Cell, Column, Row, Range and enums), the grid control of an
// outside UI control library that 004_Zennoza uses (frmDatabaseSearch, frmNewRecord, frmQuoRule).
// The grid is a DataGridView of Rows x Cols cells addressed from 0; row 0 and column 0 are the
// fixed (header) cells: frozen, read-only and drawn in the control colour. CellChange is raised
// whenever a cell's text changes, by the user or by code.
using System;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace FlexCell
{
    /// <summary>
    /// Wraps a DataGridView as a grid of text cells addressed from 0, whose row 0 and column 0 are
    /// frozen, read-only and painted in the control colour. Cell, Column, Row and Range are small
    /// handles, made anew on each call, that forward to the grid's inner cells. Borders set through
    /// a cell are kept per cell in a dictionary and drawn over the cell while it paints, and
    /// CellChange follows every change of a cell value.
    /// </summary>
    public enum AlignmentEnum
    {
        flexAlignLeftCenter = 0,
        flexAlignRightCenter = 1
    }

    public enum BorderStyleEnum
    {
        FixedSingle = 1
    }

    public enum CellTypeEnum
    {
        TextBox = 0
    }

    /// <summary>Edges of a cell as bits; designers write AllEdges as 15.</summary>
    [Flags]
    public enum EdgeEnum
    {
        Left = 1,
        Top = 2,
        Right = 4,
        Bottom = 8,
        AllEdges = 15
    }

    /// <summary>Line of a cell border; code writes Thin as 1.</summary>
    public enum LineStyleEnum
    {
        None = 0,
        Thin = 1
    }

    /// <summary>Where Enter moves the current cell: the cell to the right, or on to the next row's first cell.</summary>
    public enum MoveToEnum
    {
        Down = 0,
        Right = 1,
        NextCell = 2
    }

    public enum ResizeEnum
    {
        flexResizeNone = 0,
        Both = 3
    }

    /// <summary>One cell of a Grid.</summary>
    public class Cell
    {
        private readonly Grid grid;
        private readonly int row;
        private readonly int col;

        internal Cell(Grid grid, int row, int col)
        {
            this.grid = grid;
            this.row = row;
            this.col = col;
        }

        private DataGridViewCell Inner
        {
            get { return grid.InnerCell(row, col); }
        }

        /// <summary>The cell's text; a change raises Grid.CellChange.</summary>
        public string Text
        {
            get { return Convert.ToString(Inner.Value) ?? ""; }
            set
            {
                string text = value ?? "";
                if (Text != text) Inner.Value = text;
            }
        }

        public object Tag
        {
            get { return Inner.Tag; }
            set { Inner.Tag = value; }
        }

        /// <summary>The cell's colour; the grid paints its red, green and blue and ignores the alpha.</summary>
        public Color BackColor
        {
            get { return Inner.InheritedStyle.BackColor; }
            set { Inner.Style.BackColor = Grid.Opaque(value); }
        }

        public Color ForeColor
        {
            get { return Inner.InheritedStyle.ForeColor; }
            set { Inner.Style.ForeColor = Grid.Opaque(value); }
        }

        public bool FontBold
        {
            get { return Inner.InheritedStyle.Font != null && Inner.InheritedStyle.Font.Bold; }
            set { Inner.Style.Font = new Font(grid.Font, value ? FontStyle.Bold : FontStyle.Regular); }
        }

        public bool Locked
        {
            get { return Inner.ReadOnly; }
            set { Inner.ReadOnly = value || grid.IsFixed(row, col); }
        }

        public CellTypeEnum CellType { get; set; }

        public AlignmentEnum Alignment
        {
            get { return Grid.FromContent(Inner.InheritedStyle.Alignment); }
            set { Inner.Style.Alignment = Grid.ToContent(value); }
        }

        /// <summary>The line drawn on the given edges of the cell.</summary>
        [IndexerName("Border")]
        public LineStyleEnum this[EdgeEnum edge]
        {
            get { return grid.GetBorder(row, col, edge); }
            set { grid.SetBorder(row, col, edge, value); }
        }

        /// <summary>Scrolls the grid so that the cell shows.</summary>
        public void EnsureVisible()
        {
            grid.ShowCell(row, col);
        }
    }

    /// <summary>One column of a Grid.</summary>
    public class Column
    {
        private readonly DataGridViewColumn inner;

        internal Column(DataGridViewColumn inner)
        {
            this.inner = inner;
        }

        public int Width
        {
            get { return inner.Width; }
            set { inner.Width = value; }
        }

        public bool Visible
        {
            get { return inner.Visible; }
            set { inner.Visible = value; }
        }

        public bool Locked
        {
            get { return inner.ReadOnly; }
            set { inner.ReadOnly = value || inner.Index == 0; }
        }

        public AlignmentEnum Alignment
        {
            get { return Grid.FromContent(inner.DefaultCellStyle.Alignment); }
            set { inner.DefaultCellStyle.Alignment = Grid.ToContent(value); }
        }
    }

    /// <summary>One row of a Grid.</summary>
    public class Row
    {
        private readonly DataGridViewRow inner;

        internal Row(DataGridViewRow inner)
        {
            this.inner = inner;
        }

        public bool Visible
        {
            get { return inner.Visible; }
            set { inner.Visible = value; }
        }
    }

    /// <summary>A block of cells of a Grid.</summary>
    public class Range
    {
        private readonly Grid grid;
        private readonly int row1, col1, row2, col2;

        internal Range(Grid grid, int row1, int col1, int row2, int col2)
        {
            this.grid = grid;
            this.row1 = Math.Min(row1, row2);
            this.col1 = Math.Min(col1, col2);
            this.row2 = Math.Max(row1, row2);
            this.col2 = Math.Max(col1, col2);
        }

        /// <summary>Makes the block the selection, its first cell the current cell.</summary>
        public void SelectCells()
        {
            grid.SelectBlock(row1, col1, row2, col2);
        }
    }

    /// <summary>A grid of text cells with a fixed row 0 and column 0.</summary>
    public class Grid : DataGridView
    {
        private int mouseRow = -1;
        private int rowToShow = -1;
        private int mouseCol = -1;
        private bool boldFixedCell = true;
        private BorderStyleEnum borderStyle = BorderStyleEnum.FixedSingle;
        private ResizeEnum allowUserResizing = ResizeEnum.Both;
        private System.Collections.Generic.Dictionary<long, LineStyleEnum[]> borders =
            new System.Collections.Generic.Dictionary<long, LineStyleEnum[]>();

        public class CellChangeEventArgs : EventArgs
        {
            public CellChangeEventArgs(int row, int col)
            {
                Row = row;
                Col = col;
            }

            public int Row { get; }
            public int Col { get; }
        }

        public delegate void CellChangeEventHandler(object sender, CellChangeEventArgs e);

        /// <summary>Raised after a cell's text has changed.</summary>
        public event CellChangeEventHandler CellChange;

        public Grid()
        {
            AllowUserToAddRows = false;
            AllowUserToDeleteRows = false;
            AllowUserToOrderColumns = false;
            RowHeadersVisible = false;
            ColumnHeadersVisible = false;
            SelectionMode = DataGridViewSelectionMode.CellSelect;
            EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2;
            BackgroundColor = SystemColors.Window;
            base.MultiSelect = false;
            SetSize(2, 2);
        }

        /// <summary>Number of rows, the fixed row 0 included.</summary>
        public new int Rows
        {
            get { return base.Rows.Count; }
            set { SetSize(value, Cols); }
        }

        /// <summary>Number of columns, the fixed column 0 included.</summary>
        public int Cols
        {
            get { return Columns.Count; }
            set { SetSize(Rows, value); }
        }

        /// <summary>Row under the mouse, -1 outside the cells.</summary>
        public int MouseRow
        {
            get { return mouseRow; }
        }

        /// <summary>Column under the mouse, -1 outside the cells.</summary>
        public int MouseCol
        {
            get { return mouseCol; }
        }

        /// <summary>Row height; at least the font's height and a margin, as Mono's cells draw no text in a lower row.</summary>
        public int DefaultRowHeight
        {
            get { return RowTemplate.Height; }
            set
            {
                int height = Math.Max(value, Font.Height + 6);
                RowTemplate.Height = height;
                foreach (DataGridViewRow row in base.Rows) row.Height = height;
            }
        }

        /// <summary>False while code fills the grid; painting waits until it is True again.</summary>
        public bool AutoRedraw { get; set; } = true;

        public ResizeEnum AllowUserResizing
        {
            get { return allowUserResizing; }
            set
            {
                allowUserResizing = value;
                AllowUserToResizeColumns = value == ResizeEnum.Both;
                AllowUserToResizeRows = value == ResizeEnum.Both;
            }
        }

        public bool BoldFixedCell
        {
            get { return boldFixedCell; }
            set { boldFixedCell = value; StyleFixedCells(); }
        }

        public new BorderStyleEnum BorderStyle
        {
            get { return borderStyle; }
            set
            {
                borderStyle = value;
                base.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            }
        }

        public Color CellBorderColor { get; set; } = SystemColors.ControlDark;
        public Bitmap CheckedImage { get; set; }
        public Bitmap UncheckedImage { get; set; }
        public MoveToEnum EnterKeyMoveTo { get; set; } = MoveToEnum.Down;

        public Cell Cell(int row, int col)
        {
            return new Cell(this, row, col);
        }

        public Column Column(int col)
        {
            return new Column(Columns[col]);
        }

        public Row Row(int row)
        {
            return new Row(base.Rows[row]);
        }

        public Range Range(int row1, int col1, int row2, int col2)
        {
            return new Range(this, row1, col1, row2, col2);
        }

        internal DataGridViewCell InnerCell(int row, int col)
        {
            return base.Rows[row].Cells[col];
        }

        internal bool IsFixed(int row, int col)
        {
            return row == 0 || col == 0;
        }

        internal void ShowCell(int row, int col)
        {
            if (!base.Rows[row].Visible || base.Rows[row].Frozen) return;
            if (!IsHandleCreated || !Visible)
            {
                rowToShow = row;
                return;
            }
            if (!InnerCell(row, col).Displayed) FirstDisplayedScrollingRowIndex = row;
        }


        private void ShowPendingRow()
        {
            int row = rowToShow;
            rowToShow = -1;
            if (row >= 0 && row < base.Rows.Count && base.Rows[row].Visible) FirstDisplayedScrollingRowIndex = row;
        }

        internal void SelectBlock(int row1, int col1, int row2, int col2)
        {
            ClearSelection();
            var first = InnerCell(row1, col1);
            if (first.Visible) CurrentCell = first;
            for (int r = row1; r <= row2; r++)
                for (int c = col1; c <= col2; c++)
                    InnerCell(r, c).Selected = true;
        }

        internal LineStyleEnum GetBorder(int row, int col, EdgeEnum edge)
        {
            if (!borders.TryGetValue(Key(row, col), out var lines)) return LineStyleEnum.None;
            foreach (int bit in new[] { 1, 2, 4, 8 })
                if (((int)edge & bit) != 0) return lines[Bit(bit)];
            return LineStyleEnum.None;
        }

        internal void SetBorder(int row, int col, EdgeEnum edge, LineStyleEnum style)
        {
            if (!borders.TryGetValue(Key(row, col), out var lines)) borders[Key(row, col)] = lines = new LineStyleEnum[4];
            foreach (int bit in new[] { 1, 2, 4, 8 })
                if (((int)edge & bit) != 0) lines[Bit(bit)] = style;
            InvalidateCell(col, row);
        }

        private static long Key(int row, int col)
        {
            return ((long)row << 32) | (uint)col;
        }

        private static int Bit(int bit)
        {
            return bit == 1 ? 0 : bit == 2 ? 1 : bit == 4 ? 2 : 3;
        }

        internal static Color Opaque(Color color)
        {
            return color.IsEmpty ? color : Color.FromArgb(color.R, color.G, color.B);
        }

        internal static DataGridViewContentAlignment ToContent(AlignmentEnum alignment)
        {
            return alignment == AlignmentEnum.flexAlignRightCenter ? DataGridViewContentAlignment.MiddleRight
                : DataGridViewContentAlignment.MiddleLeft;
        }

        internal static AlignmentEnum FromContent(DataGridViewContentAlignment alignment)
        {
            return alignment == DataGridViewContentAlignment.MiddleRight ? AlignmentEnum.flexAlignRightCenter
                : AlignmentEnum.flexAlignLeftCenter;
        }

        private void SetSize(int rows, int cols)
        {
            rows = Math.Max(rows, 1);
            cols = Math.Max(cols, 1);
            while (Columns.Count < cols)
            {
                var column = new DataGridViewTextBoxColumn { SortMode = DataGridViewColumnSortMode.NotSortable };
                Columns.Add(column);
            }
            while (Columns.Count > cols) Columns.RemoveAt(Columns.Count - 1);
            if (base.Rows.Count < rows) base.Rows.Add(rows - base.Rows.Count);
            while (base.Rows.Count > rows) base.Rows.RemoveAt(base.Rows.Count - 1);
            StyleFixedCells();
        }

        private void StyleFixedCells()
        {
            if (Columns.Count == 0 || base.Rows.Count == 0) return;
            var font = Font == null ? null : new Font(Font, boldFixedCell ? FontStyle.Bold : FontStyle.Regular);
            var fixedColumn = Columns[0];
            fixedColumn.Frozen = true;
            fixedColumn.ReadOnly = true;
            fixedColumn.DefaultCellStyle.BackColor = SystemColors.Control;
            fixedColumn.DefaultCellStyle.Font = font;
            var fixedRow = base.Rows[0];
            fixedRow.Frozen = true;
            fixedRow.ReadOnly = true;
            fixedRow.DefaultCellStyle.BackColor = SystemColors.Control;
            fixedRow.DefaultCellStyle.Font = font;
        }

        protected override void OnCellValueChanged(DataGridViewCellEventArgs e)
        {
            base.OnCellValueChanged(e);
            if (e.RowIndex >= 0 && e.ColumnIndex >= 0) CellChange?.Invoke(this, new CellChangeEventArgs(e.RowIndex, e.ColumnIndex));
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            TrackMouse(e);
            base.OnMouseMove(e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            TrackMouse(e);
            base.OnMouseDown(e);
        }

        private void TrackMouse(MouseEventArgs e)
        {
            var hit = HitTest(e.X, e.Y);
            bool onCell = hit.Type == DataGridViewHitTestType.Cell;
            mouseRow = onCell ? hit.RowIndex : -1;
            mouseCol = onCell ? hit.ColumnIndex : -1;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            if (AutoRedraw) base.OnPaint(e);
            // A row asked to show before the grid was on screen is scrolled to once it is painted.
            if (rowToShow >= 0) BeginInvoke((MethodInvoker)ShowPendingRow);
        }

        protected override void OnCellPainting(DataGridViewCellPaintingEventArgs e)
        {
            base.OnCellPainting(e);
            if (e.RowIndex < 0 || e.ColumnIndex < 0 || e.Handled) return;
            if (!borders.TryGetValue(Key(e.RowIndex, e.ColumnIndex), out var lines)) return;
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All);
            var r = e.CellBounds;
            using (var pen = new Pen(CellBorderColor))
            {
                if (lines[0] != LineStyleEnum.None) e.Graphics.DrawLine(pen, r.Left, r.Top, r.Left, r.Bottom - 1);
                if (lines[1] != LineStyleEnum.None) e.Graphics.DrawLine(pen, r.Left, r.Top, r.Right - 1, r.Top);
                if (lines[2] != LineStyleEnum.None) e.Graphics.DrawLine(pen, r.Right - 1, r.Top, r.Right - 1, r.Bottom - 1);
                if (lines[3] != LineStyleEnum.None) e.Graphics.DrawLine(pen, r.Left, r.Bottom - 1, r.Right - 1, r.Bottom - 1);
            }
            e.Handled = true;
        }

        /// <summary>Enter moves to the right (or on to the next row) as EnterKeyMoveTo asks.</summary>
        protected override bool ProcessDialogKey(Keys keyData)
        {
            if (keyData == Keys.Enter && EnterKeyMoveTo != MoveToEnum.Down && CurrentCell != null)
            {
                EndEdit();
                int row = CurrentCell.RowIndex, col = CurrentCell.ColumnIndex + 1;
                while (col < Columns.Count && !Columns[col].Visible) col++;
                if (col >= Columns.Count)
                {
                    if (EnterKeyMoveTo != MoveToEnum.NextCell || row + 1 >= base.Rows.Count) return true;
                    row++;
                    col = 1;
                    while (col < Columns.Count && !Columns[col].Visible) col++;
                    if (col >= Columns.Count) return true;
                }
                if (InnerCell(row, col).Visible) CurrentCell = InnerCell(row, col);
                return true;
            }
            return base.ProcessDialogKey(keyData);
        }

        protected override bool ProcessDataGridViewKey(KeyEventArgs e)
        {
            if (e.KeyData == Keys.Enter && EnterKeyMoveTo != MoveToEnum.Down) return ProcessDialogKey(e.KeyData);
            return base.ProcessDataGridViewKey(e);
        }
    }
}
