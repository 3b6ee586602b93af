// Stand-in for ComponentOne C1FlexGrid (C1.Win.C1FlexGrid.C1FlexGrid): SaveExcel (a real .xls workbook,
// written with NPOI's HSSF), WriteXml/ReadXml (the grid's columns, rows and cells in an XML file of this
// stand-in's own layout, read back by ReadXml) and the ColumnInfo/StyleInfo texts. Written from the callers in NORMENIA.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml.Linq;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using NPOI.SS.Util;

namespace C1.Win.C1FlexGrid
{
    public partial class C1FlexGrid
    {
        // ---- Excel -----------------------------------------------------------------------------------

        public void SaveExcel(string fileName) { SaveExcel(fileName, FileFlags.None); }

        /// <summary>Writes the grid to an .xls workbook: fixed rows and columns only with IncludeFixedCells;
        /// with AsDisplayed the shown text of the visible rows and columns, else typed values of every row and column.</summary>
        public void SaveExcel(string fileName, FileFlags flags)
        {
            bool withFixed = (flags & FileFlags.IncludeFixedCells) != 0;
            bool asDisplayed = (flags & FileFlags.AsDisplayed) != 0;
            var book = new HSSFWorkbook();
            ISheet sheet = book.CreateSheet(WorkbookUtil.CreateSafeSheetName(string.IsNullOrEmpty(Name) ? "Sheet1" : Name));
            ICellStyle dateStyle = book.CreateCellStyle();
            dateStyle.DataFormat = book.CreateDataFormat().GetFormat("dd/mm/yyyy hh:mm:ss");
            int xr = 0;
            for (int r = 0; r < Rows.Count; r++)
            {
                if ((r < Rows.Fixed && !withFixed) || (asDisplayed && !Rows[r].Visible)) continue;
                IRow xrow = sheet.CreateRow(xr++);
                int xc = 0;
                for (int c = 0; c < Cols.Count; c++)
                {
                    if ((c < Cols.Fixed && !withFixed) || (asDisplayed && !Cols[c].Visible)) continue;
                    ICell cell = xrow.CreateCell(xc++);
                    object v = GetData(r, c);
                    if (v == null || v is DBNull) continue;
                    if (asDisplayed || r < Rows.Fixed) cell.SetCellValue(GetDataDisplay(r, c));
                    else if (v is DateTime d) { cell.SetCellValue(d); cell.CellStyle = dateStyle; }
                    else if (v is bool b) cell.SetCellValue(b);
                    else if (IsNumber(v)) cell.SetCellValue(Convert.ToDouble(v, CultureInfo.InvariantCulture));
                    else cell.SetCellValue(Convert.ToString(v, CultureInfo.CurrentCulture));
                }
            }
            using (var fs = new FileStream(fileName, FileMode.Create, FileAccess.Write))
                book.Write(fs);
        }

        private static bool IsNumber(object v)
        {
            return v is byte || v is sbyte || v is short || v is ushort || v is int || v is uint
                || v is long || v is ulong || v is float || v is double || v is decimal;
        }

        // ---- XML ---------------------------------------------------------------------------------------

        /// <summary>Writes columns (name, caption, width, visibility, choice list, type), rows and cells (value, check, style name).</summary>
        public void WriteXml(string fileName)
        {
            var columns = new XElement("Columns", new XAttribute("Fixed", Cols.Fixed));
            foreach (Column c in Cols)
                columns.Add(new XElement("Column",
                    new XAttribute("Name", c.Name), new XAttribute("Caption", c.Caption),
                    new XAttribute("Width", c.Width), new XAttribute("Visible", c.Visible),
                    new XAttribute("ComboList", c.ComboList), new XAttribute("TextAlign", c.TextAlign),
                    new XAttribute("TextAlignFixed", c.TextAlignFixed),
                    c.DataType == null ? null : new XAttribute("DataType", c.DataType.FullName)));
            var rows = new XElement("Rows", new XAttribute("Fixed", Rows.Fixed));
            for (int r = 0; r < Rows.Count; r++)
            {
                Row row = Rows[r];
                var xrow = new XElement("Row", new XAttribute("Height", row.Height), new XAttribute("Visible", row.Visible),
                    row.Style == null ? null : new XAttribute("Style", row.Style.Name));
                if (r >= Rows.Fixed || Rows.Fixed == 0)
                    for (int c = 0; c < Cols.Count; c++)
                    {
                        Cell cell = row.GetCell(Cols[c], false);
                        object v = GetData(r, c);
                        if (v == null && cell == null) continue;
                        var xcell = new XElement("Cell", new XAttribute("Col", c));
                        if (v != null)
                        {
                            xcell.Add(new XAttribute("Type", v.GetType().FullName));
                            xcell.Add(v is DateTime d ? d.ToString("o", CultureInfo.InvariantCulture) : Convert.ToString(v, CultureInfo.InvariantCulture));
                        }
                        if (cell != null && cell.Check != CheckEnum.None) xcell.Add(new XAttribute("Check", cell.Check));
                        if (cell?.Style != null) xcell.Add(new XAttribute("Style", cell.Style.Name));
                        xrow.Add(xcell);
                    }
                rows.Add(xrow);
            }
            new XDocument(new XElement("C1FlexGrid", columns, rows)).Save(fileName);
        }

        /// <summary>Replaces the grid's columns, rows and cells with those of a file written by WriteXml.</summary>
        public void ReadXml(string fileName)
        {
            XElement root = XDocument.Load(fileName).Root;
            if (root == null || root.Name != "C1FlexGrid") throw new InvalidDataException(fileName + " is not a grid file written by WriteXml.");
            XElement xcols = root.Element("Columns"), xrows = root.Element("Rows");
            if (xcols == null || xrows == null) throw new InvalidDataException(fileName + " has no Columns or Rows.");
            _initDepth++;
            try
            {
                var cols = new List<Column>();
                foreach (XElement x in xcols.Elements("Column"))
                {
                    Column c = Cols.NewColumn();
                    c.Name = (string)x.Attribute("Name");
                    c.Caption = (string)x.Attribute("Caption");
                    c.Width = (int?)x.Attribute("Width") ?? -1;
                    c.Visible = (bool?)x.Attribute("Visible") ?? true;
                    c.ComboList = (string)x.Attribute("ComboList");
                    c.TextAlign = ParseEnum((string)x.Attribute("TextAlign"), TextAlignEnum.General);
                    c.TextAlignFixed = ParseEnum((string)x.Attribute("TextAlignFixed"), TextAlignEnum.General);
                    string type = (string)x.Attribute("DataType");
                    if (type != null) c.DataType = Type.GetType(type);
                    cols.Add(c);
                }
                var rows = new List<Row>();
                foreach (XElement x in xrows.Elements("Row"))
                {
                    Row r = Rows.CreateRow();
                    r.Height = (int?)x.Attribute("Height") ?? -1;
                    r.Visible = (bool?)x.Attribute("Visible") ?? true;
                    r.Style = Styles[(string)x.Attribute("Style")];
                    foreach (XElement xc in x.Elements("Cell"))
                    {
                        int ci = (int)xc.Attribute("Col");
                        if (ci < 0 || ci >= cols.Count) continue;
                        Cell cell = r.GetCell(cols[ci], true);
                        string type = (string)xc.Attribute("Type");
                        if (type != null) cell.Value = ParseValue(xc.Value, type);
                        cell.Check = ParseEnum((string)xc.Attribute("Check"), CheckEnum.None);
                        cell.Style = Styles[(string)xc.Attribute("Style")];
                    }
                    rows.Add(r);
                }
                _dataSource = null;
                Cols.Reset(cols);
                Rows.Reset(rows);
                Cols.Fixed = (int?)xcols.Attribute("Fixed") ?? 1;
                Rows.Fixed = (int?)xrows.Attribute("Fixed") ?? 1;
                _row = Math.Min(_row, Rows.Count - 1);
                _col = Math.Min(_col, Cols.Count - 1);
            }
            finally { _initDepth--; }
            SyncStructure();
        }

        private static object ParseValue(string text, string typeName)
        {
            if (typeName == typeof(DBNull).FullName) return DBNull.Value;
            if (typeName == typeof(DateTime).FullName) return DateTime.Parse(text, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
            Type t = Type.GetType(typeName);
            if (t == null || t == typeof(string)) return text;
            try { return Convert.ChangeType(text, t, CultureInfo.InvariantCulture); }
            catch (Exception e) when (e is InvalidCastException || e is FormatException || e is OverflowException) { return text; }
        }

        private static T ParseEnum<T>(string text, T fallback) where T : struct
        {
            T v;
            return text != null && Enum.TryParse(text, true, out v) ? v : fallback;
        }

        // ---- ColumnInfo and StyleInfo ----------------------------------------------------------------

        private static readonly Regex EntryRegex = new Regex("([^{}\\t\\r\\n]+)\\{((?:[^{}\"]|\"[^\"]*\")*)\\}");
        private static readonly Regex PropRegex = new Regex("(\\w+)\\s*:\\s*(\"[^\"]*\"|[^;]*)");

        private static IEnumerable<KeyValuePair<string, string>> Props(string body)
        {
            foreach (Match m in PropRegex.Matches(body))
            {
                string v = m.Groups[2].Value.Trim();
                if (v.Length >= 2 && v[0] == '"' && v[v.Length - 1] == '"') v = v.Substring(1, v.Length - 2);
                yield return new KeyValuePair<string, string>(m.Groups[1].Value, v);
            }
        }

        private void ApplyColumnInfo(string info)
        {
            int at = info.IndexOf("Columns:", StringComparison.Ordinal);
            string head = at >= 0 ? info.Substring(0, at) : info;
            string body = at >= 0 ? info.Substring(at + "Columns:".Length) : "";
            int[] nums = head.Split(',').Select(s => { int n; return int.TryParse(s.Trim(), out n) ? n : -1; }).ToArray();
            _initDepth++;
            try
            {
                if (nums.Length > 0 && nums[0] >= 0) Cols.Count = nums[0];
                if (nums.Length > 1 && nums[1] >= 0) Rows.Fixed = nums[1];
                if (nums.Length > 2 && nums[2] >= 0) Cols.Fixed = nums[2];
                foreach (Match m in EntryRegex.Matches(body))
                {
                    int index;
                    if (!int.TryParse(m.Groups[1].Value.Trim(), out index) || index < 0) continue;
                    if (index >= Cols.Count) Cols.Count = index + 1;
                    Column c = Cols[index];
                    foreach (var p in Props(m.Groups[2].Value))
                    {
                        switch (p.Key)
                        {
                            case "Name": c.Name = p.Value; break;
                            case "Caption": c.Caption = p.Value; break;
                            case "Width": { int w; if (int.TryParse(p.Value, out w)) c.Width = w; break; }
                            case "Visible": { bool b; if (bool.TryParse(p.Value, out b)) c.Visible = b; break; }
                            case "ComboList": c.ComboList = p.Value; break;
                            case "TextAlign": c.TextAlign = ParseEnum(p.Value, c.TextAlign); break;
                            case "TextAlignFixed": c.TextAlignFixed = ParseEnum(p.Value, c.TextAlignFixed); break;
                            case "DataType": c.DataType = Type.GetType(p.Value) ?? Type.GetType("System." + p.Value); break;
                        }
                    }
                }
            }
            finally { _initDepth--; }
            SyncStructure();
        }

        private void ApplyStyleInfo(string info)
        {
            foreach (Match m in EntryRegex.Matches(info))
            {
                CellStyle s = Styles.Add(m.Groups[1].Value.Trim());
                foreach (var p in Props(m.Groups[2].Value))
                {
                    switch (p.Key)
                    {
                        case "BackColor": s.BackColor = (Color)TypeDescriptor.GetConverter(typeof(Color)).ConvertFromInvariantString(p.Value); break;
                        case "ForeColor": s.ForeColor = (Color)TypeDescriptor.GetConverter(typeof(Color)).ConvertFromInvariantString(p.Value); break;
                        case "Font": s.Font = (Font)TypeDescriptor.GetConverter(typeof(Font)).ConvertFromInvariantString(p.Value); break;
                    }
                }
            }
        }
    }
}
