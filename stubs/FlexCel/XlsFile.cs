// Stand-in for TMS FlexCel (FlexCel.XlsAdapter.XlsFile): opens a workbook, sets cells, inserts
// copies of and deletes row ranges and saves, for real, through NPOI (.xls and .xlsx; saving an .xls
// template as .xlsx converts values, formulas, styles, column widths and merged cells). Written from
// the callers in NORMENIA.
using System;
using System.Collections.Generic;
using System.IO;
using FlexCel.Core;
using NPOI.HSSF.UserModel;
using NPOI.SS;
using NPOI.SS.Formula;
using NPOI.SS.Formula.PTG;
using NPOI.SS.UserModel;
using NPOI.SS.Util;
using NPOI.XSSF.UserModel;

namespace FlexCel.XlsAdapter
{
    public class XlsFile
    {
        private IWorkbook wb;
        private int active = 1;

        public TRecalcMode RecalcMode { get; set; }

        public void Open(string fileName)
        {
            byte[] data = File.ReadAllBytes(fileName);
            using (var ms = new MemoryStream(data))
                wb = WorkbookFactory.Create(ms);
            active = wb.ActiveSheetIndex + 1;
        }

        /// <summary>1-based index of the sheet named sheetName; -1 when missing and throwIfNotFound is False.</summary>
        public int GetSheetIndex(string sheetName, bool throwIfNotFound)
        {
            int i = Book.GetSheetIndex(sheetName);
            if (i < 0 && throwIfNotFound)
                throw new ArgumentException("Sheet not found: " + sheetName);
            return i < 0 ? -1 : i + 1;
        }

        /// <summary>1-based index of the sheet the cell operations work on.</summary>
        public int ActiveSheet
        {
            get { return active; }
            set
            {
                if (value < 1 || value > Book.NumberOfSheets)
                    throw new ArgumentOutOfRangeException(nameof(value), "Invalid sheet index: " + value);
                active = value;
            }
        }

        private IWorkbook Book
        {
            get
            {
                if (wb == null) throw new InvalidOperationException("No workbook is open.");
                return wb;
            }
        }

        private ISheet Sheet => Book.GetSheetAt(ActiveSheet - 1);

        /// <summary>Sets the value of a cell (1-based row and column); the cell keeps its format.</summary>
        public void SetCellValue(int row, int col, object value)
        {
            ISheet sheet = Sheet;
            IRow r = sheet.GetRow(row - 1) ?? sheet.CreateRow(row - 1);
            ICell c = r.GetCell(col - 1) ?? r.CreateCell(col - 1);
            switch (value)
            {
                case null:
                case DBNull _:
                    c.SetBlank();
                    break;
                case string s:
                    c.SetCellValue(s);
                    break;
                case bool b:
                    c.SetCellValue(b);
                    break;
                case DateTime d:
                    c.SetCellValue(d);
                    break;
                case byte _: case sbyte _: case short _: case ushort _: case int _: case uint _:
                case long _: case ulong _: case float _: case double _: case decimal _:
                    c.SetCellValue(Convert.ToDouble(value));
                    break;
                default:
                    c.SetCellValue(value.ToString());
                    break;
            }
        }

        /// <summary>
        /// Inserts rowCount copies of the rows of sourceRange at destRow (1-based), moving the rows
        /// below down; values, formulas (references moved) and formats are copied, the columns of the
        /// range starting at destCol.
        /// </summary>
        public void InsertAndCopyRange(TXlsCellRange sourceRange, int destRow, int destCol, int rowCount, TFlxInsertMode insertMode)
        {
            ISheet sheet = Sheet;
            int h = sourceRange.Bottom - sourceRange.Top + 1;
            int total = h * rowCount;
            int dest0 = destRow - 1;
            int src0 = sourceRange.Top - 1;
            if (total <= 0) return;
            if (dest0 <= sheet.LastRowNum && sheet.PhysicalNumberOfRows > 0)
            {
                sheet.ShiftRows(dest0, sheet.LastRowNum, total, true, false);
                if (src0 >= dest0) src0 += total;
            }
            for (int k = 0; k < rowCount; k++)
            {
                for (int i = 0; i < h; i++)
                {
                    IRow from = sheet.GetRow(src0 + i);
                    int to0 = dest0 + k * h + i;
                    IRow to = sheet.GetRow(to0) ?? sheet.CreateRow(to0);
                    if (from == null) continue;
                    to.Height = from.Height;
                    for (int c = sourceRange.Left - 1; c <= sourceRange.Right - 1; c++)
                    {
                        ICell fc = from.GetCell(c);
                        if (fc == null) continue;
                        int tc = destCol - 1 + (c - (sourceRange.Left - 1));
                        ICell cell = to.GetCell(tc) ?? to.CreateCell(tc);
                        cell.CellStyle = fc.CellStyle;
                        CopyValue(fc, cell, to0 - (src0 + i));
                    }
                }
            }
        }

        /// <summary>Deletes the rows of range and moves the rows below up.</summary>
        public void DeleteRange(TXlsCellRange range, TFlxInsertMode insertMode)
        {
            ISheet sheet = Sheet;
            int first = range.Top - 1, last = range.Bottom - 1;
            for (int i = first; i <= last; i++)
            {
                IRow r = sheet.GetRow(i);
                if (r != null) sheet.RemoveRow(r);
            }
            if (last + 1 <= sheet.LastRowNum)
                sheet.ShiftRows(last + 1, sheet.LastRowNum, -(last - first + 1), true, false);
        }

        public void Save(string fileName, TFileFormats fileFormat)
        {
            IWorkbook book = Book;
            if (fileFormat == TFileFormats.Xlsx && book is HSSFWorkbook hssf)
                book = ToXlsx(hssf);
            for (int i = 0; i < book.NumberOfSheets; i++)
                book.GetSheetAt(i).IsSelected = i == ActiveSheet - 1;
            book.SetActiveSheet(ActiveSheet - 1);
            if (RecalcMode != TRecalcMode.Manual)
                for (int i = 0; i < book.NumberOfSheets; i++)
                    book.GetSheetAt(i).ForceFormulaRecalculation = true;
            using (var fs = new FileStream(fileName, FileMode.Create, FileAccess.Write))
                book.Write(fs, true);
        }

        private void CopyValue(ICell from, ICell to, int rowShift)
        {
            switch (from.CellType)
            {
                case CellType.Numeric: to.SetCellValue(from.NumericCellValue); break;
                case CellType.String: to.SetCellValue(from.StringCellValue); break;
                case CellType.Boolean: to.SetCellValue(from.BooleanCellValue); break;
                case CellType.Error: to.SetCellErrorValue(from.ErrorCellValue); break;
                case CellType.Formula: to.SetCellFormula(MoveFormula(from.CellFormula, rowShift)); break;
                default: to.SetBlank(); break;
            }
        }

        // Moves the relative row references of a formula by rowShift rows, as when the cell is copied.
        private string MoveFormula(string formula, int rowShift)
        {
            try
            {
                int sheetIndex = ActiveSheet - 1;
                IFormulaParsingWorkbook pw;
                IFormulaRenderingWorkbook rw;
                SpreadsheetVersion version;
                if (wb is HSSFWorkbook h)
                {
                    var e = HSSFEvaluationWorkbook.Create(h);
                    pw = e; rw = e; version = SpreadsheetVersion.EXCEL97;
                }
                else
                {
                    var e = XSSFEvaluationWorkbook.Create((XSSFWorkbook)wb);
                    pw = e; rw = e; version = SpreadsheetVersion.EXCEL2007;
                }
                Ptg[] ptgs = FormulaParser.Parse(formula, pw, FormulaType.Cell, sheetIndex);
                FormulaShifter shifter = FormulaShifter.CreateForRowCopy(sheetIndex, Sheet.SheetName, 0, version.LastRowIndex, rowShift, version);
                shifter.AdjustFormula(ptgs, sheetIndex);
                return FormulaRenderer.ToFormulaString(rw, ptgs);
            }
            catch (Exception)
            {
                return formula;
            }
        }

        // .xls workbook -> .xlsx workbook: sheets, values, formulas, styles, column widths, merged cells.
        private static XSSFWorkbook ToXlsx(HSSFWorkbook src)
        {
            var dst = new XSSFWorkbook();
            var styles = new Dictionary<short, ICellStyle>();
            for (int s = 0; s < src.NumberOfSheets; s++)
            {
                ISheet a = src.GetSheetAt(s);
                ISheet b = dst.CreateSheet(a.SheetName);
                b.DefaultColumnWidth = a.DefaultColumnWidth;
                b.DefaultRowHeight = a.DefaultRowHeight;
                int maxCol = 0;
                for (int r = a.FirstRowNum; r <= a.LastRowNum; r++)
                {
                    IRow ra = a.GetRow(r);
                    if (ra == null) continue;
                    IRow rb = b.CreateRow(r);
                    rb.Height = ra.Height;
                    foreach (ICell ca in ra)
                    {
                        ICell cb = rb.CreateCell(ca.ColumnIndex);
                        cb.CellStyle = ConvertStyle(src, dst, ca.CellStyle, styles);
                        switch (ca.CellType)
                        {
                            case CellType.Numeric: cb.SetCellValue(ca.NumericCellValue); break;
                            case CellType.String: cb.SetCellValue(ca.StringCellValue); break;
                            case CellType.Boolean: cb.SetCellValue(ca.BooleanCellValue); break;
                            case CellType.Error: cb.SetCellErrorValue(ca.ErrorCellValue); break;
                            case CellType.Formula:
                                try { cb.SetCellFormula(ca.CellFormula); }
                                catch (Exception) { cb.SetCellValue(ca.ToString()); }
                                break;
                        }
                        maxCol = Math.Max(maxCol, ca.ColumnIndex);
                    }
                }
                for (int c = 0; c <= maxCol; c++)
                {
                    b.SetColumnWidth(c, a.GetColumnWidth(c));
                    b.SetColumnHidden(c, a.IsColumnHidden(c));
                }
                for (int m = 0; m < a.NumMergedRegions; m++)
                    b.AddMergedRegion(a.GetMergedRegion(m));
            }
            return dst;
        }

        private static ICellStyle ConvertStyle(HSSFWorkbook src, XSSFWorkbook dst, ICellStyle a, Dictionary<short, ICellStyle> cache)
        {
            if (cache.TryGetValue(a.Index, out ICellStyle b)) return b;
            b = dst.CreateCellStyle();
            b.Alignment = a.Alignment;
            b.VerticalAlignment = a.VerticalAlignment;
            b.WrapText = a.WrapText;
            b.Rotation = a.Rotation;
            b.Indention = a.Indention;
            b.BorderTop = a.BorderTop;
            b.BorderBottom = a.BorderBottom;
            b.BorderLeft = a.BorderLeft;
            b.BorderRight = a.BorderRight;
            b.TopBorderColor = a.TopBorderColor;
            b.BottomBorderColor = a.BottomBorderColor;
            b.LeftBorderColor = a.LeftBorderColor;
            b.RightBorderColor = a.RightBorderColor;
            b.FillPattern = a.FillPattern;
            b.FillForegroundColor = a.FillForegroundColor;
            b.FillBackgroundColor = a.FillBackgroundColor;
            b.DataFormat = dst.CreateDataFormat().GetFormat(a.GetDataFormatString());
            IFont fa = a.GetFont(src);
            IFont fb = dst.CreateFont();
            fb.FontName = fa.FontName;
            fb.FontHeight = fa.FontHeight;
            fb.IsBold = fa.IsBold;
            fb.IsItalic = fa.IsItalic;
            fb.IsStrikeout = fa.IsStrikeout;
            fb.Underline = fa.Underline;
            fb.Color = fa.Color;
            b.SetFont(fb);
            cache[a.Index] = b;
            return b;
        }
    }
}
