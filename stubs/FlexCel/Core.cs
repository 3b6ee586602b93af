// Stand-in for TMS FlexCel (FlexCel.Core): the range and option types that FrmStatHData passes to
// XlsFile. Written from the callers in NORMENIA.
using NPOI.SS.Util;

namespace FlexCel.Core
{
    /// <summary>A block of cells given in A1 notation, e.g. "A2:BZ2".</summary>
    public class TXlsCellRange
    {
        public TXlsCellRange(string range)
        {
            CellRangeAddress a = CellRangeAddress.ValueOf(range);
            Top = a.FirstRow + 1;
            Left = a.FirstColumn + 1;
            Bottom = a.LastRow + 1;
            Right = a.LastColumn + 1;
        }

        // 1-based, inclusive.
        internal int Top { get; }
        internal int Left { get; }
        internal int Bottom { get; }
        internal int Right { get; }
    }

    /// <summary>
    /// How cells move on insert/delete. The caller casts only the values 2 and 4; the stand-in
    /// moves whole rows for both (down on insert, up on delete).
    /// </summary>
    public enum TFlxInsertMode
    {
        ShiftRowsForInsert = 2,
        ShiftRowsForDelete = 4,
    }

    /// <summary>The caller casts 3: the saved file asks Excel to recalculate every formula on opening.</summary>
    public enum TRecalcMode
    {
        Manual = 0,
        RecalcOnOpen = 3,
    }

    /// <summary>The caller casts 4 and saves to a .xlsx path; any other value keeps the format of the opened file.</summary>
    public enum TFileFormats
    {
        Xlsx = 4,
    }
}
