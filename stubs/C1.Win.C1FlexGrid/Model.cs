// Stand-in for ComponentOne C1FlexGrid (C1.Win.C1FlexGrid): rows, columns, cell styles, ranges, event
// arguments and the enums that the callers name. Written from the callers in NORMENIA.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;

namespace C1.Win.C1FlexGrid
{
    public enum CheckEnum { None, Checked, Unchecked }
    public enum AllowSortingEnum { None }
    public enum AllowDraggingEnum { None }
    public enum SelectionModeEnum { Default, Cell, Row, ListBox }
    public enum DrawModeEnum { Normal, OwnerDraw }
    [Flags] public enum FileFlags { None = 0, IncludeFixedCells = 1, AsDisplayed = 2 }
    public enum SubtotalPositionEnum { AboveData, BelowData }
    public enum AggregateEnum { Sum }
    public enum HitTestTypeEnum { None, Cell }
    public enum TextAlignEnum { General, LeftCenter, CenterCenter, RightCenter }

    public delegate void RangeEventHandler(object sender, RangeEventArgs e);
    public delegate void RowColEventHandler(object sender, RowColEventArgs e);

    public class RangeEventArgs : EventArgs
    {
        public RangeEventArgs(CellRange oldRange, CellRange newRange) { OldRange = oldRange; NewRange = newRange; }
        public CellRange OldRange { get; }
        public CellRange NewRange { get; }
        public bool Cancel { get; set; }
    }

    public class RowColEventArgs : EventArgs
    {
        public RowColEventArgs(int row, int col) { Row = row; Col = col; }
        public int Row { get; }
        public int Col { get; }
        public bool Cancel { get; set; }
    }

    public class HitTestInfo
    {
        internal HitTestInfo(HitTestTypeEnum type, int row, int column) { Type = type; Row = row; Column = column; }
        public HitTestTypeEnum Type { get; }
        public int Row { get; }
        public int Column { get; }
    }

    /// <summary>A block of cells from (r1, c1) to (r2, c2).</summary>
    public struct CellRange
    {
        public int r1, c1, r2, c2;
        internal C1FlexGrid Grid;

        internal CellRange(C1FlexGrid grid, int row1, int col1, int row2, int col2)
        {
            Grid = grid; r1 = row1; c1 = col1; r2 = row2; c2 = col2;
        }

        public int TopRow { get { return Math.Min(r1, r2); } }
        public int BottomRow { get { return Math.Max(r1, r2); } }
        public int LeftCol { get { return Math.Min(c1, c2); } }
        public int RightCol { get { return Math.Max(c1, c2); } }

        public bool IsValid
        {
            get
            {
                if (Grid == null || TopRow < 0 || LeftCol < 0) return false;
                return BottomRow < Grid.Rows.Count && RightCol < Grid.Cols.Count;
            }
        }
    }

    public class CellStyle
    {
        private Color _backColor = Color.Empty, _foreColor = Color.Empty;
        private Font _font;
        internal C1FlexGrid Owner;

        internal CellStyle(string name, C1FlexGrid owner) { Name = name; Owner = owner; }

        public string Name { get; }
        public Color BackColor { get { return _backColor; } set { _backColor = value; Owner?.RefreshView(); } }
        public Color ForeColor { get { return _foreColor; } set { _foreColor = value; Owner?.RefreshView(); } }
        public Font Font { get { return _font; } set { _font = value; Owner?.RefreshView(); } }
    }

    public class CellStyleCollection : IEnumerable<CellStyle>
    {
        private readonly Dictionary<string, CellStyle> _styles = new Dictionary<string, CellStyle>(StringComparer.OrdinalIgnoreCase);
        private readonly C1FlexGrid _grid;

        internal CellStyleCollection(C1FlexGrid grid)
        {
            _grid = grid;
            Add("Normal");
            Add("Fixed").BackColor = SystemColors.Control;
        }

        /// <summary>Adds a style of that name, or returns the one that already has it.</summary>
        public CellStyle Add(string name)
        {
            CellStyle s;
            if (!_styles.TryGetValue(name, out s)) { s = new CellStyle(name, _grid); _styles.Add(name, s); }
            return s;
        }

        /// <summary>The style of that name, or Nothing when there is none.</summary>
        public CellStyle this[string name]
        {
            get { CellStyle s; return name != null && _styles.TryGetValue(name, out s) ? s : null; }
        }

        public CellStyle Normal { get { return this["Normal"]; } }
        public CellStyle Fixed { get { return this["Fixed"]; } }
        public int Count { get { return _styles.Count; } }

        public IEnumerator<CellStyle> GetEnumerator() { return _styles.Values.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    internal class Cell
    {
        public object Value;
        public CheckEnum Check;
        public CellStyle Style;
    }

    public class Row
    {
        internal C1FlexGrid Grid;
        internal DataRow DataRow;
        internal Dictionary<Column, Cell> Cells;
        private int _height = -1;
        private bool _visible = true;
        private CellStyle _style;

        internal Cell GetCell(Column col, bool create)
        {
            Cell c = null;
            if (Cells != null) Cells.TryGetValue(col, out c);
            if (c == null && create)
            {
                if (Cells == null) Cells = new Dictionary<Column, Cell>();
                c = new Cell();
                Cells.Add(col, c);
            }
            return c;
        }

        /// <summary>Height in pixels; -1 takes Rows.DefaultSize.</summary>
        public int Height { get { return _height; } set { _height = value; Grid?.RowLayoutChanged(); } }
        public bool Visible { get { return _visible; } set { _visible = value; Grid?.RowLayoutChanged(); } }
        public bool IsVisible { get { return _visible; } }
        public CellStyle Style { get { return _style; } set { _style = value; Grid?.RefreshView(); } }
        public int Index { get { return Grid == null ? -1 : Grid.Rows.IndexOf(this); } }
    }

    public class Column
    {
        internal C1FlexGrid Grid;
        internal string BoundName;
        internal string FilterText;
        private string _name = "", _caption = "", _comboList = "";
        private bool _visible = true;
        private int _width = -1;
        private CellStyle _style;
        private TextAlignEnum _textAlign, _textAlignFixed;

        public string Name { get { return _name; } set { _name = value ?? ""; } }
        public string Caption { get { return _caption; } set { _caption = value ?? ""; Grid?.ColumnLayoutChanged(); } }
        public bool Visible { get { return _visible; } set { _visible = value; Grid?.ColumnLayoutChanged(); } }
        /// <summary>Width in pixels; -1 takes the default width.</summary>
        public int Width { get { return _width; } set { _width = value; Grid?.ColumnLayoutChanged(); } }
        /// <summary>Choices offered when a cell of the column is edited, separated by ';' or '|'; "..." gives the cells a button that raises CellButtonClick.</summary>
        public string ComboList { get { return _comboList; } set { _comboList = value ?? ""; Grid?.RefreshView(); } }
        public CellStyle Style { get { return _style; } set { _style = value; Grid?.RefreshView(); } }
        public TextAlignEnum TextAlign { get { return _textAlign; } set { _textAlign = value; Grid?.ColumnLayoutChanged(); } }
        public TextAlignEnum TextAlignFixed { get { return _textAlignFixed; } set { _textAlignFixed = value; Grid?.ColumnLayoutChanged(); } }
        public Type DataType { get; set; }
        public int Index { get { return Grid == null ? -1 : Grid.Cols.IndexOf(this); } }
    }

    public class RowCollection : IEnumerable<Row>
    {
        private readonly C1FlexGrid _grid;
        internal readonly List<Row> List = new List<Row>();
        private int _fixed = 1, _defaultSize = 20;

        internal RowCollection(C1FlexGrid grid) { _grid = grid; }

        private Row NewRow() { return new Row { Grid = _grid }; }

        public int Count
        {
            get { return List.Count; }
            set
            {
                if (value < 0) throw new ArgumentOutOfRangeException(nameof(value));
                if (value < List.Count) List.RemoveRange(value, List.Count - value);
                while (List.Count < value) List.Add(NewRow());
                _grid.RowsChanged();
            }
        }

        /// <summary>Rows at the top that hold the column captions (row 0) and are not data.</summary>
        public int Fixed { get { return _fixed; } set { _fixed = Math.Max(0, value); if (List.Count < _fixed) Count = _fixed; else _grid.RowsChanged(); } }

        /// <summary>Default row height in pixels.</summary>
        public int DefaultSize { get { return _defaultSize; } set { _defaultSize = value; _grid.RowLayoutChanged(); } }

        public Row this[int index] { get { return List[index]; } }

        public Row Add()
        {
            var r = NewRow();
            List.Add(r);
            _grid.RowsChanged();
            return r;
        }

        public Row Insert(int index)
        {
            var r = NewRow();
            List.Insert(index, r);
            _grid.RowsChanged();
            return r;
        }

        public Row Remove(int index)
        {
            var r = List[index];
            List.RemoveAt(index);
            r.Grid = null;
            _grid.RowsChanged();
            return r;
        }

        public int IndexOf(Row row) { return List.IndexOf(row); }

        internal void Reset(IEnumerable<Row> rows)
        {
            List.Clear();
            foreach (var r in rows) { r.Grid = _grid; List.Add(r); }
        }

        internal Row CreateRow() { return NewRow(); }

        public IEnumerator<Row> GetEnumerator() { return List.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class ColumnCollection : IEnumerable<Column>
    {
        private readonly C1FlexGrid _grid;
        internal readonly List<Column> List = new List<Column>();
        private int _fixed = 1;

        internal ColumnCollection(C1FlexGrid grid) { _grid = grid; }

        internal Column NewColumn() { return new Column { Grid = _grid }; }

        public int Count
        {
            get { return List.Count; }
            set
            {
                if (value < 0) throw new ArgumentOutOfRangeException(nameof(value));
                if (value < List.Count)
                {
                    foreach (var c in List.GetRange(value, List.Count - value)) _grid.ForgetColumn(c);
                    List.RemoveRange(value, List.Count - value);
                }
                while (List.Count < value) List.Add(NewColumn());
                _grid.ColumnsChanged();
            }
        }

        /// <summary>Columns at the left that are headers, not data.</summary>
        public int Fixed { get { return _fixed; } set { _fixed = Math.Max(0, value); if (List.Count < _fixed) Count = _fixed; else _grid.ColumnsChanged(); } }

        public Column this[int index] { get { return List[index]; } }

        public Column this[string name]
        {
            get
            {
                int i = IndexOf(name);
                if (i < 0) throw new ArgumentException("No column named '" + name + "'.", nameof(name));
                return List[i];
            }
        }

        public Column Add()
        {
            var c = NewColumn();
            List.Add(c);
            _grid.ColumnsChanged();
            return c;
        }

        public void Move(int indexOld, int indexNew)
        {
            var c = List[indexOld];
            List.RemoveAt(indexOld);
            List.Insert(indexNew, c);
            _grid.ColumnsChanged();
        }

        /// <summary>Index of the column of that name (exact match first, then ignoring case), or -1.</summary>
        public int IndexOf(string name)
        {
            if (name == null) return -1;
            int i = List.FindIndex(c => c.Name == name);
            return i >= 0 ? i : List.FindIndex(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase));
        }

        public int IndexOf(Column col) { return List.IndexOf(col); }

        internal void Reset(IEnumerable<Column> cols)
        {
            List.Clear();
            foreach (var c in cols) { c.Grid = _grid; List.Add(c); }
        }

        public IEnumerator<Column> GetEnumerator() { return List.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}
