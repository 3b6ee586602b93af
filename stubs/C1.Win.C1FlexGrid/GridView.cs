// Stand-in for ComponentOne C1FlexGrid (C1.Win.C1FlexGrid): the DataGridView (virtual mode) that shows the
// grid's cells, with check boxes, cell buttons, choice lists and header filters. Written from the callers in NORMENIA.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
    internal sealed class GridView : DataGridView
    {
        private readonly C1FlexGrid _grid;
        private int _userAction;

        public GridView(C1FlexGrid grid)
        {
            _grid = grid;
            VirtualMode = true;
            AllowUserToAddRows = false;
            AllowUserToDeleteRows = false;
            AllowUserToOrderColumns = false;
            AllowUserToResizeRows = false;
            RowHeadersVisible = false;
            DoubleBuffered = true;
            BackgroundColor = SystemColors.Window;
            EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2;
        }

        private int Fixed { get { return _grid.Rows.Fixed; } }
        private bool InRange(int vr, int vc) { return vr >= 0 && vc >= 0 && vr + Fixed < _grid.Rows.Count && vc < _grid.Cols.Count; }
        internal bool UserAction { get { return _userAction > 0; } }

        protected override void OnMouseDown(MouseEventArgs e) { _userAction++; try { base.OnMouseDown(e); } finally { _userAction--; } }
        protected override void OnKeyDown(KeyEventArgs e) { _userAction++; try { base.OnKeyDown(e); } finally { _userAction--; } }
        protected override bool ProcessDialogKey(Keys keyData) { _userAction++; try { return base.ProcessDialogKey(keyData); } finally { _userAction--; } }

        // The view picks a current cell of its own when it is first shown: put back the grid's cursor.
        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            BeginInvoke(new Action(_grid.ShowCursor));
        }

        protected override void OnCurrentCellChanged(EventArgs e)
        {
            base.OnCurrentCellChanged(e);
            _grid.ViewCursorMoved();
        }

        protected override void OnCellValueNeeded(DataGridViewCellValueEventArgs e)
        {
            base.OnCellValueNeeded(e);
            if (InRange(e.RowIndex, e.ColumnIndex)) e.Value = _grid.GetDataDisplay(e.RowIndex + Fixed, e.ColumnIndex);
        }

        protected override void OnCellValuePushed(DataGridViewCellValueEventArgs e)
        {
            base.OnCellValuePushed(e);
            if (!InRange(e.RowIndex, e.ColumnIndex)) return;
            int row = e.RowIndex + Fixed, col = e.ColumnIndex;
            string text = e.Value as string ?? Convert.ToString(e.Value, CultureInfo.CurrentCulture);
            object value = text;
            Type type = _grid.Cols[col].DataType;
            if (text == null || text.Length == 0) value = null;
            else if (type != null && type != typeof(string) && type != typeof(object))
            {
                try { value = Convert.ChangeType(text, type, CultureInfo.CurrentCulture); }
                catch (Exception ex) when (ex is FormatException || ex is InvalidCastException || ex is OverflowException) { return; }
            }
            _grid.SetData(row, col, value);
        }

        protected override void OnCellFormatting(DataGridViewCellFormattingEventArgs e)
        {
            base.OnCellFormatting(e);
            if (!InRange(e.RowIndex, e.ColumnIndex)) return;
            CellStyle s = _grid.EffectiveStyle(e.RowIndex + Fixed, e.ColumnIndex);
            if (!s.BackColor.IsEmpty) e.CellStyle.BackColor = s.BackColor;
            if (!s.ForeColor.IsEmpty) e.CellStyle.ForeColor = s.ForeColor;
            if (s.Font != null) e.CellStyle.Font = s.Font;
        }

        private bool IsButtonColumn(int col) { return _grid.AllowEditing && _grid.Cols[col].ComboList == "..."; }

        private string[] ChoiceList(int col)
        {
            string list = _grid.Cols[col].ComboList;
            if (string.IsNullOrEmpty(list) || list == "...") return new string[0];
            return list.Split(new[] { ';', '|' }, StringSplitOptions.RemoveEmptyEntries);
        }

        protected override void OnCellBeginEdit(DataGridViewCellCancelEventArgs e)
        {
            if (!InRange(e.RowIndex, e.ColumnIndex)) { e.Cancel = true; return; }
            int row = e.RowIndex + Fixed, col = e.ColumnIndex;
            if (!_grid.AllowEditing || col < _grid.Cols.Fixed || _grid.GetCellCheck(row, col) != CheckEnum.None
                || !string.IsNullOrEmpty(_grid.Cols[col].ComboList))
                e.Cancel = true;
            base.OnCellBeginEdit(e);
        }

        protected override void OnCellPainting(DataGridViewCellPaintingEventArgs e)
        {
            base.OnCellPainting(e);
            if (e.Handled || !InRange(e.RowIndex, e.ColumnIndex)) return;
            int row = e.RowIndex + Fixed, col = e.ColumnIndex;
            CheckEnum check = _grid.GetCellCheck(row, col);
            bool selected = (e.State & DataGridViewElementStates.Selected) != 0;
            if (check != CheckEnum.None)
            {
                e.Paint(e.ClipBounds, DataGridViewPaintParts.All & ~DataGridViewPaintParts.ContentForeground);
                int size = Math.Min(13, e.CellBounds.Height - 4);
                var box = new Rectangle(e.CellBounds.X + 3, e.CellBounds.Y + (e.CellBounds.Height - size) / 2, size, size);
                ControlPaint.DrawCheckBox(e.Graphics, box, check == CheckEnum.Checked ? ButtonState.Checked | ButtonState.Flat : ButtonState.Flat);
                var textRect = Rectangle.FromLTRB(box.Right + 3, e.CellBounds.Top, e.CellBounds.Right - 2, e.CellBounds.Bottom);
                TextRenderer.DrawText(e.Graphics, _grid.Cols[col].DataType == typeof(bool) ? "" : Convert.ToString(e.FormattedValue), e.CellStyle.Font, textRect,
                    selected ? e.CellStyle.SelectionForeColor : e.CellStyle.ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis);
                e.Handled = true;
            }
            else if (IsButtonColumn(col))
            {
                e.Paint(e.ClipBounds, DataGridViewPaintParts.All);
                Rectangle b = ButtonBounds(e.CellBounds);
                ControlPaint.DrawButton(e.Graphics, b, ButtonState.Normal);
                Image img = _grid.CellButtonImage;
                if (img != null)
                {
                    int w = Math.Min(img.Width, b.Width - 4), h = Math.Min(img.Height, b.Height - 4);
                    e.Graphics.DrawImage(img, b.X + (b.Width - w) / 2, b.Y + (b.Height - h) / 2, w, h);
                }
                else TextRenderer.DrawText(e.Graphics, "...", e.CellStyle.Font, b, SystemColors.ControlText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
                e.Handled = true;
            }
        }

        private static Rectangle ButtonBounds(Rectangle cell)
        {
            int w = Math.Min(cell.Height, cell.Width);
            return new Rectangle(cell.Right - w, cell.Top, w - 1, cell.Height - 1);
        }

        protected override void OnCellMouseClick(DataGridViewCellMouseEventArgs e)
        {
            base.OnCellMouseClick(e);
            if (e.Button != MouseButtons.Left || !InRange(e.RowIndex, e.ColumnIndex)) return;
            int row = e.RowIndex + Fixed, col = e.ColumnIndex;
            if (col < _grid.Cols.Fixed || !_grid.AllowEditing) return;
            CheckEnum check = _grid.GetCellCheck(row, col);
            if (check != CheckEnum.None)
            {
                _grid.SetCellCheck(row, col, check == CheckEnum.Checked ? CheckEnum.Unchecked : CheckEnum.Checked);
                return;
            }
            Rectangle cell = GetCellDisplayRectangle(col, e.RowIndex, false);
            if (IsButtonColumn(col))
            {
                if (e.X >= cell.Width - Math.Min(cell.Height, cell.Width)) _grid.RaiseCellButtonClick(row, col);
                return;
            }
            string[] choices = ChoiceList(col);
            if (choices.Length == 0) return;
            var menu = new ContextMenuStrip();
            foreach (string choice in choices)
            {
                string value = choice;
                menu.Items.Add(value, null, (s, a) => _grid.SetData(row, col, value));
            }
            menu.Closed += (s, a) => BeginInvoke(new Action(menu.Dispose));
            menu.Show(this, new Point(cell.Left, cell.Bottom));
        }

        protected override void OnColumnHeaderMouseClick(DataGridViewCellMouseEventArgs e)
        {
            base.OnColumnHeaderMouseClick(e);
            if (!_grid.AllowFiltering || e.Button != MouseButtons.Left || e.ColumnIndex < 0 || e.ColumnIndex >= _grid.Cols.Count) return;
            int col = e.ColumnIndex;
            var values = new SortedSet<string>(StringComparer.CurrentCulture);
            for (int r = Fixed; r < _grid.Rows.Count && values.Count < 500; r++) values.Add(_grid.GetDataDisplay(r, col));
            var menu = new ContextMenuStrip();
            menu.Items.Add("(*)", null, (s, a) => _grid.ApplyFilter(col, null));
            foreach (string v in values)
            {
                string text = v;
                var item = (ToolStripMenuItem)menu.Items.Add(text.Length == 0 ? "( )" : text, null, (s, a) => _grid.ApplyFilter(col, text));
                item.Checked = _grid.Cols[col].FilterText == text;
            }
            menu.Closed += (s, a) => BeginInvoke(new Action(menu.Dispose));
            Rectangle header = GetCellDisplayRectangle(col, -1, false);
            menu.Show(this, new Point(header.Left, header.Bottom));
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            _grid.RaiseClick(e);
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            _grid.RaiseMouseClick(e);
        }

        protected override void OnDataError(bool displayErrorDialogIfNoHandler, DataGridViewDataErrorEventArgs e)
        {
            e.ThrowException = false;
        }
    }
}
