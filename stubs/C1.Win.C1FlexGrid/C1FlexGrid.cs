// Stand-in for ComponentOne C1FlexGrid (C1.Win.C1FlexGrid.C1FlexGrid): a grid control that keeps its cells
// (values, check boxes, styles), rows and columns for real, binds a DataTable, and shows them in a
// DataGridView (virtual mode) inside. Written from the callers in NORMENIA.
//
// A new grid has 10 columns and 1 row. Rows.Fixed rows (default 1) are headers: row 0 shows the column captions, and Item(0, c) is Cols(c).Caption.
// Cols.Fixed columns (default 1) are grey header columns on the left. A DataTable given to DataSource
// becomes one column per DataColumn after the fixed columns (Name and Caption = ColumnName) and one row per
// DataRow after the fixed rows; writing a cell of such a row writes the DataRow.
//
// ColumnInfo (set by designers and resources) is read as "count,fixedRows,fixedCols[,...],Columns:" followed
// by column entries separated by tabs or new lines, each "index{Key:Value;Key:"text";...}" with the keys
// Name, Caption, Width, Visible, ComboList, TextAlign, TextAlignFixed, DataType (a .NET type name).
// The cells of a Boolean column (below the fixed rows) are check boxes: their check is their value, True for Checked.
// StyleInfo is read as style entries separated by tabs or new lines, each "Name{BackColor:Orange;ForeColor:...;Font:...;}";
// the named styles are added to Styles.
// With AllowFiltering, a click on a column header offers that column's values; choosing one hides the other
// rows ("(*)" shows all again) and raises AfterFilter.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
    public partial class C1FlexGrid : Control, ISupportInitialize
    {
        private readonly GridView _view;
        private int _row = -1, _col = -1;
        private int _initDepth;
        private bool _syncingCursor;
        private bool _allowEditing = true, _extendLastCol;
        private SelectionModeEnum _selectionMode;
        private object _dataSource;
        private string _columnInfo = "", _styleInfo = "";

        public event RangeEventHandler BeforeRowColChange;
        public event RangeEventHandler AfterRowColChange;
        public event RangeEventHandler AfterSelChange;
        public event RowColEventHandler CellButtonClick;
        public event EventHandler AfterFilter;

        public C1FlexGrid()
        {
            _view = new GridView(this) { Dock = DockStyle.Fill };
            Controls.Add(_view);
            Rows = new RowCollection(this);
            Cols = new ColumnCollection(this);
            Styles = new CellStyleCollection(this);
            Size = new Size(240, 150);
            _initDepth++;
            Cols.Count = 10;
            Rows.Count = 1;
            _initDepth--;
            SyncStructure();
        }

        // ---- collections and simple properties -------------------------------------------------

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public RowCollection Rows { get; }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public ColumnCollection Cols { get; }
        public CellStyleCollection Styles { get; }

        public bool AllowEditing { get { return _allowEditing; } set { _allowEditing = value; } }
        public bool AllowFiltering { get; set; }
        public AllowSortingEnum AllowSorting { get; set; }
        public AllowDraggingEnum AllowDragging { get; set; }
        public DrawModeEnum DrawMode { get; set; }
        public SubtotalPositionEnum SubtotalPosition { get; set; } = SubtotalPositionEnum.BelowData;
        public Image CellButtonImage { get; set; }

        public SelectionModeEnum SelectionMode
        {
            get { return _selectionMode; }
            set
            {
                _selectionMode = value;
                _view.SelectionMode = value == SelectionModeEnum.Row || value == SelectionModeEnum.ListBox
                    ? DataGridViewSelectionMode.FullRowSelect : DataGridViewSelectionMode.CellSelect;
                _view.MultiSelect = value == SelectionModeEnum.ListBox;
            }
        }

        public bool ExtendLastCol { get { return _extendLastCol; } set { _extendLastCol = value; ColumnLayoutChanged(); } }

        /// <summary>Columns as text (see the top of this file).</summary>
        public string ColumnInfo
        {
            get { return _columnInfo; }
            set { _columnInfo = value ?? ""; ApplyColumnInfo(_columnInfo); }
        }

        /// <summary>Named styles as text (see the top of this file).</summary>
        public string StyleInfo
        {
            get { return _styleInfo; }
            set { _styleInfo = value ?? ""; ApplyStyleInfo(_styleInfo); }
        }

        // ---- cursor and selection ----------------------------------------------------------------

        public int Row { get { return _row; } set { MoveCursor(value, _col, false); } }
        public int Col { get { return _col; } set { MoveCursor(_row, value, false); } }

        public CellRange Selection
        {
            get
            {
                if (_row >= 0 && (_selectionMode == SelectionModeEnum.Row || _selectionMode == SelectionModeEnum.ListBox))
                    return new CellRange(this, _row, Cols.Fixed, _row, Cols.Count - 1);
                return new CellRange(this, _row, _col, _row, _col);
            }
        }

        private void MoveCursor(int row, int col, bool fromView)
        {
            if (row < -1 || row >= Rows.Count) throw new ArgumentOutOfRangeException(nameof(row));
            if (col < -1 || col >= Cols.Count) throw new ArgumentOutOfRangeException(nameof(col));
            if (row == _row && col == _col) { if (!fromView) ShowCursor(); return; }
            CellRange oldCursor = new CellRange(this, _row, _col, _row, _col);
            CellRange oldSel = Selection;
            var before = new RangeEventArgs(oldCursor, new CellRange(this, row, col, row, col));
            BeforeRowColChange?.Invoke(this, before);
            if (before.Cancel) { ShowCursor(); return; }
            _row = row;
            _col = col;
            if (!fromView) ShowCursor();
            AfterRowColChange?.Invoke(this, new RangeEventArgs(oldCursor, new CellRange(this, row, col, row, col)));
            AfterSelChange?.Invoke(this, new RangeEventArgs(oldSel, Selection));
        }

        /// <summary>Puts the view's current cell where Row and Col are (none when the cursor is on a fixed row).</summary>
        internal void ShowCursor()
        {
            if (_initDepth > 0 || _view.ColumnCount == 0) return;
            _syncingCursor = true;
            try
            {
                int vr = _row - Rows.Fixed;
                int vc = Math.Max(_col, 0);
                if (vr >= 0 && vr < _view.RowCount && vc < _view.ColumnCount && _view.Columns[vc].Visible && _view.Rows[vr].Visible)
                    _view.CurrentCell = _view[vc, vr];
                else
                {
                    _view.CurrentCell = null;
                    _view.ClearSelection();
                }
            }
            catch (InvalidOperationException) { }
            finally { _syncingCursor = false; }
        }

        internal void ViewCursorMoved()
        {
            if (_syncingCursor || _initDepth > 0 || !(_view.UserAction || _view.ContainsFocus)) return;
            var cc = _view.CurrentCell;
            if (cc == null) return;
            MoveCursor(cc.RowIndex + Rows.Fixed, cc.ColumnIndex, true);
        }

        // ---- cells ---------------------------------------------------------------------------------

        public object this[int row, int col]
        {
            get { return GetData(row, col); }
            set { SetData(row, col, value); }
        }

        public object this[int row, string colName]
        {
            get { return GetData(row, Cols.IndexOf(Cols[colName])); }
            set { SetData(row, Cols.IndexOf(Cols[colName]), value); }
        }

        public object GetData(int row, int col)
        {
            Row r = Rows[row];
            Column c = Cols[col];
            if (row == 0 && Rows.Fixed > 0) return c.Caption;
            if (r.DataRow != null && c.BoundName != null && r.DataRow.RowState != DataRowState.Detached && r.DataRow.RowState != DataRowState.Deleted)
                return r.DataRow[c.BoundName];
            return r.GetCell(c, false)?.Value;
        }

        public void SetData(int row, int col, object value)
        {
            Row r = Rows[row];
            Column c = Cols[col];
            if (row == 0 && Rows.Fixed > 0) { c.Caption = value == null ? "" : Convert.ToString(value, CultureInfo.CurrentCulture); return; }
            if (r.DataRow != null && c.BoundName != null)
                r.DataRow[c.BoundName] = value ?? DBNull.Value;
            else if (value != null || r.GetCell(c, false) != null)
                r.GetCell(c, true).Value = value;
            RefreshView();
        }

        public void SetCellCheck(int row, int col, CheckEnum check)
        {
            Column c = Cols[col];
            if (IsBooleanCell(row, c)) { SetData(row, col, check == CheckEnum.Checked); return; }
            Rows[row].GetCell(c, true).Check = check;
            RefreshView();
        }

        public CheckEnum GetCellCheck(int row, int col)
        {
            Column c = Cols[col];
            if (IsBooleanCell(row, c)) return true.Equals(GetData(row, col)) ? CheckEnum.Checked : CheckEnum.Unchecked;
            return Rows[row].GetCell(c, false)?.Check ?? CheckEnum.None;
        }

        private bool IsBooleanCell(int row, Column c) { return row >= Rows.Fixed && c.DataType == typeof(bool); }

        /// <summary>Gives the cell the style of that name; a name that Styles does not hold leaves the cell without a style of its own.</summary>
        public void SetCellStyle(int row, int col, string styleName)
        {
            SetCellStyle(row, col, Styles[styleName]);
        }

        public void SetCellStyle(int row, int col, CellStyle style)
        {
            Column c = Cols[col];
            Row r = Rows[row];
            if (style != null || r.GetCell(c, false) != null) r.GetCell(c, true).Style = style;
            RefreshView();
        }

        public HitTestInfo HitTest(int x, int y)
        {
            var h = _view.HitTest(x, y);
            if (h.Type == DataGridViewHitTestType.Cell)
                return new HitTestInfo(HitTestTypeEnum.Cell, h.RowIndex + Rows.Fixed, h.ColumnIndex);
            if (h.Type == DataGridViewHitTestType.ColumnHeader && Rows.Fixed > 0)
                return new HitTestInfo(HitTestTypeEnum.Cell, 0, h.ColumnIndex);
            return new HitTestInfo(HitTestTypeEnum.None, -1, -1);
        }

        /// <summary>Display text of a cell: its value as text, empty for Nothing and DBNull.</summary>
        internal string GetDataDisplay(int row, int col)
        {
            object v = GetData(row, col);
            return v == null || v is DBNull ? "" : Convert.ToString(v, CultureInfo.CurrentCulture);
        }

        internal CellStyle EffectiveStyle(int row, int col)
        {
            Column c = Cols[col];
            Row r = Rows[row];
            return r.GetCell(c, false)?.Style ?? r.Style ?? c.Style ?? (col < Cols.Fixed || row < Rows.Fixed ? Styles.Fixed : Styles.Normal);
        }

        // ---- binding -------------------------------------------------------------------------------

        /// <summary>A DataTable (or DataView) whose columns and rows the grid shows; Nothing leaves an empty grid.</summary>
        public object DataSource
        {
            get { return _dataSource; }
            set
            {
                _dataSource = value;
                DataTable table = value as DataTable ?? (value as DataView)?.Table;
                IEnumerable<DataRow> dataRows = value is DataView dv ? dv.Cast<DataRowView>().Select(v => v.Row)
                    : table?.Rows.Cast<DataRow>() ?? Enumerable.Empty<DataRow>();
                _initDepth++;
                try
                {
                    var cols = new List<Column>();
                    for (int i = 0; i < Cols.Fixed; i++) cols.Add(Cols.NewColumn());
                    if (table != null)
                        foreach (DataColumn dc in table.Columns)
                        {
                            var c = Cols.NewColumn();
                            c.Name = dc.ColumnName;
                            c.Caption = dc.ColumnName;
                            c.DataType = dc.DataType;
                            c.BoundName = dc.ColumnName;
                            cols.Add(c);
                        }
                    Cols.Reset(cols);
                    var rows = new List<Row>();
                    for (int i = 0; i < Rows.Fixed; i++) rows.Add(Rows.CreateRow());
                    foreach (DataRow dr in dataRows)
                    {
                        var r = Rows.CreateRow();
                        r.DataRow = dr;
                        rows.Add(r);
                    }
                    Rows.Reset(rows);
                    _row = Rows.Count > Rows.Fixed ? Rows.Fixed : -1;
                    _col = Cols.Count > Cols.Fixed ? Cols.Fixed : -1;
                }
                finally { _initDepth--; }
                SyncStructure();
            }
        }

        // ---- sizing, totals, filter ----------------------------------------------------------------

        public void AutoSizeCols() { AutoSizeCols(0, Cols.Count - 1, 0); }
        public void AutoSizeCols(int extraSpace) { AutoSizeCols(0, Cols.Count - 1, extraSpace); }

        public void AutoSizeCols(int col1, int col2, int extraSpace)
        {
            if (Cols.Count == 0) return;
            col1 = Math.Max(0, col1);
            col2 = Math.Min(Cols.Count - 1, col2);
            _initDepth++;
            try
            {
                for (int c = col1; c <= col2; c++)
                {
                    int w = 0, measured = 0;
                    // The widest text of the first 1000 shown rows sets the width.
                    for (int r = 0; r < Rows.Count && measured < 1000; r++)
                    {
                        if (!Rows[r].Visible) continue;
                        measured++;
                        Font f = EffectiveStyle(r, c).Font ?? Font;
                        w = Math.Max(w, TextRenderer.MeasureText(GetDataDisplay(r, c), f).Width);
                    }
                    Cols[c].Width = w + 8 + extraSpace;
                }
            }
            finally { _initDepth--; }
            SyncColumnLayout();
        }

        /// <summary>Adds total rows: with groupOn -1 one row for all data rows, else one row after (or before) each run of equal values in column groupOn.</summary>
        public void Subtotal(AggregateEnum function, int level, int groupOn, int totalOn, string caption)
        {
            if (totalOn < 0 || totalOn >= Cols.Count) throw new ArgumentOutOfRangeException(nameof(totalOn));
            int captionCol = groupOn >= 0 ? groupOn : Math.Min(Cols.Fixed, Cols.Count - 1);
            var result = new List<Row>();
            for (int i = 0; i < Rows.Fixed; i++) result.Add(Rows[i]);
            int start = Rows.Fixed;
            _initDepth++;
            try
            {
                while (start < Rows.Count)
                {
                    int end = start;
                    string key = groupOn >= 0 ? GetDataDisplay(start, groupOn) : null;
                    while (end + 1 < Rows.Count && (groupOn < 0 || GetDataDisplay(end + 1, groupOn) == key)) end++;
                    double sum = 0;
                    for (int r = start; r <= end; r++) sum += ToNumber(GetData(r, totalOn));
                    Row total = Rows.CreateRow();
                    total.Style = Styles.Fixed;
                    total.GetCell(Cols[captionCol], true).Value = groupOn >= 0 ? caption + key : caption;
                    total.GetCell(Cols[totalOn], true).Value = sum;
                    if (SubtotalPosition == SubtotalPositionEnum.AboveData) result.Add(total);
                    for (int r = start; r <= end; r++) result.Add(Rows[r]);
                    if (SubtotalPosition == SubtotalPositionEnum.BelowData) result.Add(total);
                    start = end + 1;
                }
                Rows.Reset(result);
            }
            finally { _initDepth--; }
            SyncStructure();
        }

        private static double ToNumber(object v)
        {
            if (v == null || v is DBNull) return 0;
            if (v is string s) { double d; return double.TryParse(s, NumberStyles.Any, CultureInfo.CurrentCulture, out d) ? d : 0; }
            try { return Convert.ToDouble(v, CultureInfo.CurrentCulture); } catch (Exception e) when (e is InvalidCastException || e is FormatException) { return 0; }
        }

        /// <summary>Shows only the rows whose cell in column col reads text (Nothing shows all again), then raises AfterFilter.</summary>
        internal void ApplyFilter(int col, string text)
        {
            Cols[col].FilterText = text;
            _initDepth++;
            try
            {
                for (int r = Rows.Fixed; r < Rows.Count; r++)
                {
                    bool show = true;
                    for (int c = 0; c < Cols.Count && show; c++)
                        if (Cols[c].FilterText != null && GetDataDisplay(r, c) != Cols[c].FilterText) show = false;
                    Rows[r].Visible = show;
                }
            }
            finally { _initDepth--; }
            SyncRowLayout();
            AfterFilter?.Invoke(this, EventArgs.Empty);
        }

        // ---- ISupportInitialize and syncing with the view ------------------------------------------

        public void BeginInit() { _initDepth++; }

        public void EndInit()
        {
            if (_initDepth > 0) _initDepth--;
            if (_initDepth == 0) SyncStructure();
        }

        internal void RowsChanged()
        {
            if (_row >= Rows.Count) _row = Rows.Count - 1;
            SyncStructure();
        }

        internal void ColumnsChanged()
        {
            if (_col >= Cols.Count) _col = Cols.Count - 1;
            SyncStructure();
        }

        internal void ForgetColumn(Column c)
        {
            foreach (var r in Rows.List) r.Cells?.Remove(c);
        }

        internal void RowLayoutChanged() { if (_initDepth == 0) SyncRowLayout(); }
        internal void ColumnLayoutChanged() { if (_initDepth == 0) SyncColumnLayout(); }
        internal void RefreshView() { if (_initDepth == 0) _view.Invalidate(); }

        private void SyncStructure()
        {
            if (_initDepth > 0) return;
            _syncingCursor = true;
            try
            {
                if (_view.ColumnCount != Cols.Count)
                {
                    _view.RowCount = 0;
                    _view.Columns.Clear();
                    for (int i = 0; i < Cols.Count; i++)
                        _view.Columns.Add(new DataGridViewTextBoxColumn { SortMode = DataGridViewColumnSortMode.NotSortable });
                }
                SyncColumnLayout();
                _view.RowCount = Cols.Count == 0 ? 0 : Math.Max(0, Rows.Count - Rows.Fixed);
                SyncRowLayout();
            }
            finally { _syncingCursor = false; }
            ShowCursor();
            _view.Invalidate();
        }

        private void SyncColumnLayout()
        {
            if (_initDepth > 0 || _view.ColumnCount != Cols.Count) return;
            _view.ColumnHeadersVisible = Rows.Fixed > 0;
            int lastVisible = Cols.List.FindLastIndex(c => c.Visible);
            for (int i = 0; i < Cols.Count; i++)
            {
                Column c = Cols[i];
                var vc = _view.Columns[i];
                vc.HeaderText = c.Caption;
                vc.Visible = c.Visible;
                vc.Frozen = i < Cols.Fixed;
                vc.ReadOnly = i < Cols.Fixed;
                vc.AutoSizeMode = _extendLastCol && i == lastVisible ? DataGridViewAutoSizeColumnMode.Fill : DataGridViewAutoSizeColumnMode.NotSet;
                if (c.Width > 0 && vc.AutoSizeMode != DataGridViewAutoSizeColumnMode.Fill) vc.Width = c.Width;
                vc.DefaultCellStyle.Alignment = ToAlignment(c.TextAlign);
                vc.HeaderCell.Style.Alignment = ToAlignment(c.TextAlignFixed);
            }
            _view.Invalidate();
        }

        private void SyncRowLayout()
        {
            if (_initDepth > 0) return;
            int h = Math.Max(Rows.DefaultSize, 2);
            _view.RowTemplate.Height = h;
            if (Rows.Fixed > 0 && Rows.Count > 0)
            {
                _view.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
                _view.ColumnHeadersHeight = Math.Max(Rows[0].Height > 0 ? Rows[0].Height : h, 4);
            }
            for (int vr = 0; vr < _view.RowCount; vr++)
            {
                Row r = Rows[vr + Rows.Fixed];
                var row = _view.Rows[vr];
                int rh = r.Height > 0 ? r.Height : h;
                if (row.Height != rh) row.Height = rh;
                if (row.Visible != r.Visible)
                {
                    if (!r.Visible && _view.CurrentCell != null && _view.CurrentCell.RowIndex == vr) _view.CurrentCell = null;
                    row.Visible = r.Visible;
                }
            }
            _view.Invalidate();
        }

        private static DataGridViewContentAlignment ToAlignment(TextAlignEnum a)
        {
            switch (a)
            {
                case TextAlignEnum.RightCenter: return DataGridViewContentAlignment.MiddleRight;
                case TextAlignEnum.CenterCenter: return DataGridViewContentAlignment.MiddleCenter;
                case TextAlignEnum.LeftCenter: return DataGridViewContentAlignment.MiddleLeft;
                default: return DataGridViewContentAlignment.NotSet;
            }
        }

        internal void RaiseCellButtonClick(int row, int col) { CellButtonClick?.Invoke(this, new RowColEventArgs(row, col)); }
        internal void RaiseClick(EventArgs e) { OnClick(e); }
        internal void RaiseMouseClick(MouseEventArgs e) { OnMouseClick(e); }

        protected override void OnFontChanged(EventArgs e)
        {
            base.OnFontChanged(e);
            _view.Invalidate();
        }
    }
}
