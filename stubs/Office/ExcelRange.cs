// Stand-in for the Office object model: Excel's Range with Font, Interior, Borders and Characters
// (Microsoft.Office.Interop.Excel), as this project's reports (004) and import (007) call them.
// Values, formulas (kept as text), number formats, alignment, fonts, fills, borders, merges,
// column widths and hidden rows/columns are kept in the sheet's ClosedXML worksheet.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text;
using System.Text.RegularExpressions;
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel
{
    internal enum RangeKind { Cells, Rows, Columns }

    /// <summary>Gives Range its parameterized Range(Cell1, Cell2) property (C# cannot name a member after its class).</summary>
    public abstract class RangeBase
    {
        [IndexerName("Range")]
        public Range this[object Cell1, object Cell2 = null] => SubRange(Cell1, Cell2);
        internal abstract Range SubRange(object Cell1, object Cell2);
    }

    /// <summary>Excel.Range: a block R1..R2 x C1..C2 of one sheet. Rows/Columns views index by row/column.</summary>
    public class Range : RangeBase, IEnumerable
    {
        internal const int MaxRow = 1048576, MaxCol = 16384;
        internal readonly Worksheet Sheet;
        internal readonly int R1, C1, R2, C2;
        internal readonly RangeKind Kind;

        internal Range(Worksheet ws, int r1, int c1, int r2, int c2, RangeKind kind = RangeKind.Cells)
        {
            Sheet = ws;
            R1 = Math.Min(r1, r2); R2 = Math.Max(r1, r2); C1 = Math.Min(c1, c2); C2 = Math.Max(c1, c2);
            Kind = kind;
        }

        internal bool WholeCols => R1 == 1 && R2 == MaxRow;
        internal bool WholeRows => C1 == 1 && C2 == MaxCol;
        internal int NRows => R2 - R1 + 1;
        internal int NCols => C2 - C1 + 1;
        internal IXLCell TopLeft => Sheet.Xl.Cell(R1, C1);
        internal IXLRange XlRange => Sheet.Xl.Range(R1, C1, R2, C2);

        /// <summary>Cells that hold something (whole rows/columns are limited to the used block).</summary>
        internal IEnumerable<IXLCell> UsedCells()
        {
            if (!WholeCols && !WholeRows) { foreach (var c in XlRange.Cells()) yield return c; yield break; }
            var u = Sheet.Xl.RangeUsed(XLCellsUsedOptions.Contents);
            if (u == null) yield break;
            int r2 = Math.Min(R2, u.RangeAddress.LastAddress.RowNumber), c2 = Math.Min(C2, u.RangeAddress.LastAddress.ColumnNumber);
            for (int r = R1; r <= r2; r++) for (int c = C1; c <= c2; c++) yield return Sheet.Xl.Cell(r, c);
        }

        internal void Style(Action<IXLStyle> set)
        {
            if (WholeCols && WholeRows) set(Sheet.Xl.Style);
            else if (WholeCols) set(Sheet.Xl.Columns(C1, C2).Style);
            else if (WholeRows) set(Sheet.Xl.Rows(R1, R2).Style);
            else set(XlRange.Style);
        }
        internal IXLStyle FirstStyle => TopLeft.Style;

        // ---- navigation -------------------------------------------------------------------------------

        [IndexerName("Item")]
        public object this[object RowIndex, object ColumnIndex = null]
        {
            get => ItemAt(RowIndex, ColumnIndex);
            set
            {
                var r = ItemAt(RowIndex, ColumnIndex);
                if (value is Range src) src.Copy(r); else r.Value = value;
            }
        }

        internal Range ItemAt(object RowIndex, object ColumnIndex)
        {
            if (RowIndex is string s && X.Missing(ColumnIndex))
            {
                // Columns("B:Z") / Rows("3:5") / Columns("B")
                if (Kind == RangeKind.Columns || Kind == RangeKind.Rows) return WithKind(SubRange(s, null), Kind);
                return SubRange(s, null);
            }
            if (X.Missing(ColumnIndex))
            {
                int i = Convert.ToInt32(RowIndex);
                switch (Kind)
                {
                    case RangeKind.Rows: return new Range(Sheet, R1 + i - 1, C1, R1 + i - 1, C2, RangeKind.Rows);
                    case RangeKind.Columns: return new Range(Sheet, R1, C1 + i - 1, R2, C1 + i - 1, RangeKind.Columns);
                    default:
                        int w = NCols;
                        return Cell(R1 + (i - 1) / w, C1 + (i - 1) % w);
                }
            }
            int col = ColumnIndex is string cs ? ColNumber(cs) : Convert.ToInt32(ColumnIndex);
            return Cell(R1 + Convert.ToInt32(RowIndex) - 1, C1 + col - 1);
        }

        private Range Cell(int r, int c) => new Range(Sheet, r, c, r, c);
        private static Range WithKind(Range r, RangeKind k) => new Range(r.Sheet, r.R1, r.C1, r.R2, r.C2, k);

        public object _Default(object RowIndex = null, object ColumnIndex = null) => X.Missing(RowIndex) ? Value : ItemAt(RowIndex, ColumnIndex);

        public Range Cells => WithKind(this, RangeKind.Cells);
        public Range Rows => WithKind(this, RangeKind.Rows);
        public Range Columns => WithKind(this, RangeKind.Columns);
        public Range EntireRow => new Range(Sheet, R1, 1, R2, MaxCol, RangeKind.Rows);
        public Range EntireColumn => new Range(Sheet, 1, C1, MaxRow, C2, RangeKind.Columns);
        public Range CurrentRegion => Sheet.UsedRange;
        public Range MergeArea
        {
            get
            {
                var m = TopLeft.MergedRange();
                if (m == null) return Cell(R1, C1);
                return new Range(Sheet, m.RangeAddress.FirstAddress.RowNumber, m.RangeAddress.FirstAddress.ColumnNumber,
                    m.RangeAddress.LastAddress.RowNumber, m.RangeAddress.LastAddress.ColumnNumber);
            }
        }
        public int Row => R1;
        public int Column => C1;
        public int Count => Kind == RangeKind.Rows ? NRows : Kind == RangeKind.Columns ? NCols : NRows * NCols;
        public Worksheet Worksheet => Sheet;
        public object Parent => Sheet;
        public _Application Application => Sheet.Wb.App;
        public Range Areas => this;

        public Range Offset(object RowOffset = null, object ColumnOffset = null)
        {
            int dr = X.Int(RowOffset, 0), dc = X.Int(ColumnOffset, 0);
            return new Range(Sheet, R1 + dr, C1 + dc, R2 + dr, C2 + dc, Kind);
        }
        public Range get_Offset(object RowOffset = null, object ColumnOffset = null) => Offset(RowOffset, ColumnOffset);

        public Range Resize(object RowSize = null, object ColumnSize = null)
        {
            int nr = X.Int(RowSize, NRows), nc = X.Int(ColumnSize, NCols);
            return new Range(Sheet, R1, C1, R1 + nr - 1, C1 + nc - 1);
        }
        public Range get_Resize(object RowSize = null, object ColumnSize = null) => Resize(RowSize, ColumnSize);

        /// <summary>A range relative to this range's top-left cell.</summary>
        internal override Range SubRange(object Cell1, object Cell2)
        {
            if (Cell1 is Range a)
            {
                var b = X.Missing(Cell2) ? a : (Range)Cell2;
                return new Range(Sheet, Math.Min(a.R1, b.R1), Math.Min(a.C1, b.C1), Math.Max(a.R2, b.R2), Math.Max(a.C2, b.C2));
            }
            string s = Convert.ToString(Cell1);
            if (!X.Missing(Cell2)) s = s + ":" + (Cell2 is Range rb ? rb.Address(false, false) : Convert.ToString(Cell2));
            var p = Parse(s);
            return new Range(Sheet, R1 + p[0] - 1, C1 + p[1] - 1, p[2] == MaxRow ? MaxRow : R1 + p[2] - 1, p[3] == MaxCol ? MaxCol : C1 + p[3] - 1);
        }
        public Range get_Range(object Cell1, object Cell2 = null) => SubRange(Cell1, Cell2);

        public Range End(XlDirection Direction)
        {
            int r = R1, c = C1;
            var ws = Sheet.Xl;
            switch (Direction)
            {
                case XlDirection.xlDown: while (r < MaxRow && !ws.Cell(r + 1, c).IsEmpty()) r++; break;
                case XlDirection.xlUp: while (r > 1 && !ws.Cell(r - 1, c).IsEmpty()) r--; break;
                case XlDirection.xlToRight: while (c < MaxCol && !ws.Cell(r, c + 1).IsEmpty()) c++; break;
                case XlDirection.xlToLeft: while (c > 1 && !ws.Cell(r, c - 1).IsEmpty()) c--; break;
            }
            return Cell(r, c);
        }
        public Range get_End(XlDirection Direction) => End(Direction);

        /// <summary>"A1:B2", "$A$1", "B:Z", "3:5" -> {r1, c1, r2, c2} (1-based; whole columns/rows reach the sheet's end).</summary>
        internal static int[] Parse(string a)
        {
            a = a.Replace("$", "").Trim();
            int comma = a.IndexOf(',');
            if (comma >= 0) a = a.Substring(0, comma);   // only the first area of a multi-area reference
            int bang = a.LastIndexOf('!');
            if (bang >= 0) a = a.Substring(bang + 1);
            var parts = a.Split(':');
            var p1 = Ref(parts[0]);
            var p2 = parts.Length > 1 ? Ref(parts[1]) : p1;
            int r1 = p1[0], c1 = p1[1], r2 = p2[0], c2 = p2[1];
            if (r1 == 0) { r1 = 1; r2 = MaxRow; }
            if (c1 == 0) { c1 = 1; c2 = MaxCol; }
            return new[] { Math.Min(r1, r2), Math.Min(c1, c2), Math.Max(r1, r2), Math.Max(c1, c2) };
        }

        private static int[] Ref(string s)
        {
            var m = Regex.Match(s.Trim(), "^([A-Za-z]*)([0-9]*)$");
            if (!m.Success) throw new ArgumentException("Not a cell reference: " + s);
            int c = m.Groups[1].Value.Length == 0 ? 0 : ColNumber(m.Groups[1].Value);
            int r = m.Groups[2].Value.Length == 0 ? 0 : int.Parse(m.Groups[2].Value);
            return new[] { r, c };
        }

        internal static int ColNumber(string letters)
        {
            int n = 0;
            foreach (char ch in letters.ToUpperInvariant()) n = n * 26 + (ch - 'A' + 1);
            return n;
        }

        internal static string ColLetters(int c)
        {
            string s = "";
            while (c > 0) { int m = (c - 1) % 26; s = (char)('A' + m) + s; c = (c - 1) / 26; }
            return s;
        }

        public string Address(object RowAbsolute = null, object ColumnAbsolute = null, object ReferenceStyle = null,
            object External = null, object RelativeTo = null)
        {
            bool ra = X.Bool(RowAbsolute, true), ca = X.Bool(ColumnAbsolute, true);
            string One(int r, int c) => (ca ? "$" : "") + ColLetters(c) + (ra ? "$" : "") + r;
            string s;
            if (WholeCols && !WholeRows) s = (ca ? "$" : "") + ColLetters(C1) + ":" + (ca ? "$" : "") + ColLetters(C2);
            else if (WholeRows && !WholeCols) s = (ra ? "$" : "") + R1 + ":" + (ra ? "$" : "") + R2;
            else s = R1 == R2 && C1 == C2 ? One(R1, C1) : One(R1, C1) + ":" + One(R2, C2);
            if (X.Bool(External, false)) s = "[" + Sheet.Wb.Name + "]" + Sheet.Name + "!" + s;
            return s;
        }
        public string get_Address(object RowAbsolute = null, object ColumnAbsolute = null, object ReferenceStyle = null,
            object External = null, object RelativeTo = null) => Address(RowAbsolute, ColumnAbsolute, ReferenceStyle, External, RelativeTo);

        public IEnumerator GetEnumerator()
        {
            if (Kind == RangeKind.Rows) for (int r = R1; r <= R2; r++) yield return new Range(Sheet, r, C1, r, C2, RangeKind.Rows);
            else if (Kind == RangeKind.Columns) for (int c = C1; c <= C2; c++) yield return new Range(Sheet, R1, c, R2, c, RangeKind.Columns);
            else for (int r = R1; r <= R2; r++) for (int c = C1; c <= C2; c++) yield return Cell(r, c);
        }

        // ---- values -----------------------------------------------------------------------------------

        internal static object ToObject(IXLCell c)
        {
            XLCellValue v;
            try { v = c.Value; }
            catch { return c.HasFormula ? (object)("=" + c.FormulaA1) : null; }
            switch (v.Type)
            {
                case XLDataType.Blank: return null;
                case XLDataType.Boolean: return v.GetBoolean();
                case XLDataType.Number: return v.GetNumber();
                case XLDataType.Text: return v.GetText();
                case XLDataType.DateTime: return v.GetDateTime();
                case XLDataType.TimeSpan: return v.GetTimeSpan().TotalDays;
                default: return v.ToString();
            }
        }

        /// <summary>Stores a value as Excel does for an entered value: "=..." is a formula (kept as text), numbers
        /// in text become numbers unless the cell is formatted as text ("@").</summary>
        internal static void PutTyped(IXLCell c, object value, bool r1c1 = false)
        {
            if (X.Missing(value)) { c.Clear(XLClearOptions.Contents); return; }
            if (value is string s)
            {
                if (s.Length > 1 && s[0] == '=')
                {
                    if (r1c1) c.FormulaR1C1 = s.Substring(1); else c.FormulaA1 = s.Substring(1);
                    return;
                }
                if (s.Length == 0) { c.Clear(XLClearOptions.Contents); return; }
                bool textFormat = c.Style.NumberFormat.Format == "@";
                string t = s.Trim();
                if (!textFormat && t.Length > 1 && t.EndsWith("%") && double.TryParse(t.Substring(0, t.Length - 1), NumberStyles.Float, CultureInfo.CurrentCulture, out double pct))
                {
                    // "37.5%" is the number 0.375 shown as a percentage.
                    c.SetValue(pct / 100);
                    if (c.Style.NumberFormat.NumberFormatId <= 0 && string.IsNullOrEmpty(c.Style.NumberFormat.Format))
                        c.Style.NumberFormat.Format = t.Contains(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator) ? "0.00%" : "0%";
                    return;
                }
                if (!textFormat && s.Trim().Length > 0 && !s.StartsWith("'") && double.TryParse(s, NumberStyles.Float, CultureInfo.CurrentCulture, out double d))
                {
                    c.SetValue(d);
                    return;
                }
                if (s.StartsWith("'")) s = s.Substring(1);
                c.SetValue(s);
                return;
            }
            if (value is bool b) { c.SetValue(b); return; }
            if (value is DateTime dt) { c.SetValue(dt); return; }
            if (value is TimeSpan ts) { c.SetValue(ts); return; }
            if (value is decimal || value is double || value is float || value is int || value is long || value is short || value is byte || value is uint || value is ulong || value is ushort || value is sbyte)
            {
                c.SetValue(Convert.ToDouble(value));
                return;
            }
            if (value is Enum) { c.SetValue(Convert.ToDouble(Convert.ToInt64(value))); return; }
            c.SetValue(Convert.ToString(value));
        }

        private object GetArray(Func<IXLCell, object> f)
        {
            if (NRows == 1 && NCols == 1) return f(TopLeft);
            var arr = Array.CreateInstance(typeof(object), new[] { NRows, NCols }, new[] { 1, 1 });
            for (int r = 0; r < NRows; r++) for (int c = 0; c < NCols; c++) arr.SetValue(f(Sheet.Xl.Cell(R1 + r, C1 + c)), r + 1, c + 1);
            return arr;
        }

        private void SetAll(object value, bool r1c1)
        {
            if (value is Array a && a.Rank == 2)
            {
                int lr = a.GetLowerBound(0), lc = a.GetLowerBound(1);
                for (int r = 0; r < Math.Min(NRows, a.GetLength(0)); r++)
                    for (int c = 0; c < Math.Min(NCols, a.GetLength(1)); c++)
                        PutTyped(Sheet.Xl.Cell(R1 + r, C1 + c), a.GetValue(lr + r, lc + c), r1c1);
                return;
            }
            if (value is Array a1 && a1.Rank == 1)
            {
                int l = a1.GetLowerBound(0);
                for (int c = 0; c < Math.Min(NCols, a1.Length); c++) PutTyped(Sheet.Xl.Cell(R1, C1 + c), a1.GetValue(l + c), r1c1);
                return;
            }
            if (WholeCols || WholeRows)
            {
                foreach (var cell in UsedCells().ToList()) PutTyped(cell, value, r1c1);
                return;
            }
            if (r1c1 && value is string f && f.StartsWith("="))
            {
                // A relative R1C1 formula fills each cell relative to itself.
                for (int r = R1; r <= R2; r++) for (int c = C1; c <= C2; c++) PutTyped(Sheet.Xl.Cell(r, c), value, true);
                return;
            }
            for (int r = R1; r <= R2; r++) for (int c = C1; c <= C2; c++) PutTyped(Sheet.Xl.Cell(r, c), value, r1c1);
        }

        public object Value { get => GetArray(ToObject); set => SetAll(value, false); }
        public object Value2
        {
            get => GetArray(c => { var o = ToObject(c); return o is DateTime d ? d.ToOADate() : o; });
            set => SetAll(value, false);
        }
        public object get_Value(object RangeValueDataType = null) => Value;
        public void set_Value(object RangeValueDataType, object value) => Value = value;

        public object Formula
        {
            get => GetArray(c => c.HasFormula ? "=" + c.FormulaA1 : ConstantText(c));
            set => SetAll(value, false);
        }
        public object FormulaR1C1
        {
            get => GetArray(c => c.HasFormula ? "=" + c.FormulaR1C1 : ConstantText(c));
            set => SetAll(value, true);
        }
        public object FormulaLocal { get => Formula; set => Formula = value; }
        public bool HasFormula => TopLeft.HasFormula;

        private static string ConstantText(IXLCell c)
        {
            var o = ToObject(c);
            if (o == null) return "";
            if (o is double d) return d.ToString(CultureInfo.CurrentCulture);
            if (o is bool b) return b ? "TRUE" : "FALSE";
            return Convert.ToString(o, CultureInfo.CurrentCulture);
        }

        /// <summary>The displayed text of the top-left cell.</summary>
        public object Text
        {
            get
            {
                try { return TopLeft.GetFormattedString(); } catch { return ConstantText(TopLeft); }
            }
        }

        public object NumberFormat
        {
            get => FirstStyle.NumberFormat.Format;
            set => Style(s => s.NumberFormat.Format = Convert.ToString(value));
        }
        public object NumberFormatLocal { get => NumberFormat; set => NumberFormat = value; }

        public void Clear() { XlRange.Clear(); }
        public void ClearContents() { foreach (var c in UsedCells().ToList()) c.Clear(XLClearOptions.Contents); }
        public void ClearFormats() { XlRange.Clear(XLClearOptions.AllFormats); }

        // ---- formats ----------------------------------------------------------------------------------

        public object HorizontalAlignment
        {
            get
            {
                switch (FirstStyle.Alignment.Horizontal)
                {
                    case XLAlignmentHorizontalValues.Left: return (int)Constants.xlLeft;
                    case XLAlignmentHorizontalValues.Right: return (int)Constants.xlRight;
                    case XLAlignmentHorizontalValues.Center: return (int)Constants.xlCenter;
                    case XLAlignmentHorizontalValues.CenterContinuous: return (int)Constants.xlCenterAcrossSelection;
                    case XLAlignmentHorizontalValues.Justify: return (int)Constants.xlJustify;
                    case XLAlignmentHorizontalValues.Distributed: return (int)Constants.xlDistributed;
                    case XLAlignmentHorizontalValues.Fill: return (int)Constants.xlFill;
                    default: return (int)Constants.xlGeneral;
                }
            }
            set
            {
                XLAlignmentHorizontalValues h;
                switch (Convert.ToInt32(value))
                {
                    case (int)Constants.xlLeft: h = XLAlignmentHorizontalValues.Left; break;
                    case (int)Constants.xlRight: h = XLAlignmentHorizontalValues.Right; break;
                    case (int)Constants.xlCenter: h = XLAlignmentHorizontalValues.Center; break;
                    case (int)Constants.xlCenterAcrossSelection: h = XLAlignmentHorizontalValues.CenterContinuous; break;
                    case (int)Constants.xlJustify: h = XLAlignmentHorizontalValues.Justify; break;
                    case (int)Constants.xlDistributed: h = XLAlignmentHorizontalValues.Distributed; break;
                    case (int)Constants.xlFill: h = XLAlignmentHorizontalValues.Fill; break;
                    default: h = XLAlignmentHorizontalValues.General; break;
                }
                Style(s => s.Alignment.Horizontal = h);
            }
        }

        public object VerticalAlignment
        {
            get
            {
                switch (FirstStyle.Alignment.Vertical)
                {
                    case XLAlignmentVerticalValues.Top: return (int)Constants.xlTop;
                    case XLAlignmentVerticalValues.Center: return (int)Constants.xlCenter;
                    case XLAlignmentVerticalValues.Justify: return (int)Constants.xlJustify;
                    case XLAlignmentVerticalValues.Distributed: return (int)Constants.xlDistributed;
                    default: return (int)Constants.xlBottom;
                }
            }
            set
            {
                XLAlignmentVerticalValues v;
                switch (Convert.ToInt32(value))
                {
                    case (int)Constants.xlTop: v = XLAlignmentVerticalValues.Top; break;
                    case (int)Constants.xlCenter: v = XLAlignmentVerticalValues.Center; break;
                    case (int)Constants.xlJustify: v = XLAlignmentVerticalValues.Justify; break;
                    case (int)Constants.xlDistributed: v = XLAlignmentVerticalValues.Distributed; break;
                    default: v = XLAlignmentVerticalValues.Bottom; break;
                }
                Style(s => s.Alignment.Vertical = v);
            }
        }

        public object WrapText { get => FirstStyle.Alignment.WrapText; set => Style(s => s.Alignment.WrapText = Convert.ToBoolean(value)); }
        public object ShrinkToFit { get => FirstStyle.Alignment.ShrinkToFit; set => Style(s => s.Alignment.ShrinkToFit = Convert.ToBoolean(value)); }
        public object IndentLevel { get => FirstStyle.Alignment.Indent; set => Style(s => s.Alignment.Indent = Convert.ToInt32(value)); }
        public object Orientation
        {
            get => FirstStyle.Alignment.TextRotation;
            set
            {
                int v = Convert.ToInt32(value);
                int rot = v == (int)XlOrientation.xlUpward ? 90 : v == (int)XlOrientation.xlDownward ? 180 : v == (int)XlOrientation.xlVertical ? 255 : v == (int)XlOrientation.xlHorizontal ? 0 : v < 0 ? 90 - v : v;
                Style(s => s.Alignment.TextRotation = rot);
            }
        }

        public Font Font => new Font(this);
        public Interior Interior => new Interior(this);
        public Borders Borders => new Borders(this);
        public Characters Characters(object Start = null, object Length = null) => new Characters(this, X.Int(Start, 1), X.Int(Length, -1));
        public Characters get_Characters(object Start = null, object Length = null) => Characters(Start, Length);

        public object BorderAround(object LineStyle = null, XlBorderWeight Weight = XlBorderWeight.xlThin, XlColorIndex ColorIndex = XlColorIndex.xlColorIndexAutomatic, object Color = null)
        {
            var bs = Border.ToXl(X.Int(LineStyle, (int)XlLineStyle.xlContinuous), (int)Weight);
            var rng = XlRange;
            rng.FirstRow().Style.Border.TopBorder = bs;
            rng.LastRow().Style.Border.BottomBorder = bs;
            rng.FirstColumn().Style.Border.LeftBorder = bs;
            rng.LastColumn().Style.Border.RightBorder = bs;
            return true;
        }

        // ---- merge, sizes, visibility -----------------------------------------------------------------

        public object Merge(object Across = null)
        {
            if (X.Bool(Across, false)) for (int r = R1; r <= R2; r++) Sheet.Xl.Range(r, C1, r, C2).Merge();
            else XlRange.Merge();
            return null;
        }
        public void UnMerge() { XlRange.Unmerge(); }
        public object MergeCells
        {
            get => TopLeft.IsMerged();
            set { if (Convert.ToBoolean(value)) Merge(); else UnMerge(); }
        }

        public object ColumnWidth
        {
            get => Sheet.Xl.Column(C1).Width;
            set
            {
                double w = Convert.ToDouble(value);
                if (WholeRows)
                {
                    // Every column of the sheet: the sheet's default width, and each column already defined.
                    Sheet.Xl.ColumnWidth = w;
                    foreach (var col in Sheet.Xl.Columns()) col.Width = w;
                    return;
                }
                for (int c = C1; c <= C2; c++) Sheet.Xl.Column(c).Width = w;
            }
        }
        public object RowHeight
        {
            get => Sheet.Xl.Row(R1).Height;
            set
            {
                double h = Convert.ToDouble(value);
                if (WholeCols)
                {
                    // Every row of the sheet: the sheet's default height, and each row already defined.
                    Sheet.Xl.RowHeight = h;
                    foreach (var row in Sheet.Xl.Rows()) row.Height = h;
                    return;
                }
                for (int r = R1; r <= R2; r++) Sheet.Xl.Row(r).Height = h;
            }
        }
        public object Width => Enumerable.Range(C1, Math.Min(NCols, 1000)).Sum(c => Sheet.Xl.Column(c).Width) * 5.25;
        public object Height => Enumerable.Range(R1, Math.Min(NRows, 10000)).Sum(r => Sheet.Xl.Row(r).Height);
        public object Left => Enumerable.Range(1, C1 - 1).Sum(c => Sheet.Xl.Column(c).Width) * 5.25;
        public object Top => Enumerable.Range(1, R1 - 1).Sum(r => Sheet.Xl.Row(r).Height);

        /// <summary>Hides whole columns (Columns view / whole-column ranges) or rows.</summary>
        public object Hidden
        {
            get => Kind == RangeKind.Columns || WholeCols ? Sheet.Xl.Column(C1).IsHidden : Sheet.Xl.Row(R1).IsHidden;
            set
            {
                bool h = Convert.ToBoolean(value);
                if (Kind == RangeKind.Columns || WholeCols) { var cols = Sheet.Xl.Columns(C1, C2); if (h) cols.Hide(); else cols.Unhide(); }
                else { var rows = Sheet.Xl.Rows(R1, R2); if (h) rows.Hide(); else rows.Unhide(); }
            }
        }

        /// <summary>Column width from the longest displayed text (no font metrics here); rows keep their height.</summary>
        public object AutoFit()
        {
            if (Kind == RangeKind.Rows && !WholeCols) return true;
            var used = Sheet.Xl.RangeUsed(XLCellsUsedOptions.Contents);
            int lastRow = used == null ? 0 : used.RangeAddress.LastAddress.RowNumber;
            int r1 = WholeCols || Kind == RangeKind.Columns ? 1 : R1, r2 = WholeCols || Kind == RangeKind.Columns ? lastRow : Math.Min(R2, lastRow);
            for (int c = C1; c <= Math.Min(C2, used == null ? C1 : used.RangeAddress.LastAddress.ColumnNumber); c++)
            {
                int max = 0;
                for (int r = r1; r <= r2; r++)
                {
                    var cell = Sheet.Xl.Cell(r, c);
                    if (cell.IsEmpty() || cell.IsMerged()) continue;
                    string t;
                    try { t = cell.GetFormattedString(); } catch { t = ConstantText(cell); }
                    foreach (var line in t.Split('\n')) max = Math.Max(max, line.Length);
                }
                if (max > 0) Sheet.Xl.Column(c).Width = Math.Min(255, max + 2);
            }
            return true;
        }

        // ---- selection, clipboard ---------------------------------------------------------------------

        public object Select() { Sheet.Activate(); Sheet.SelectionRange = this; return true; }
        public object Activate() => Select();

        /// <summary>Copies to Destination, or puts the range as tab-separated text (one line per row) on the clipboard.</summary>
        public object Copy(object Destination = null)
        {
            if (!X.Missing(Destination))
            {
                var d = (Range)Destination;
                d.Sheet.Xl.Cell(d.R1, d.C1).CopyFrom(XlRange);
                return true;
            }
            X.SetClipboardText(ToText());
            return true;
        }

        public object Cut(object Destination = null)
        {
            Copy(Destination);
            if (!X.Missing(Destination)) XlRange.Clear();
            return true;
        }

        internal string ToText()
        {
            int r2 = R2, c2 = C2;
            if (WholeCols || WholeRows)
            {
                var u = Sheet.Xl.RangeUsed(XLCellsUsedOptions.Contents);
                r2 = u == null ? R1 : Math.Min(R2, u.RangeAddress.LastAddress.RowNumber);
                c2 = u == null ? C1 : Math.Min(C2, u.RangeAddress.LastAddress.ColumnNumber);
            }
            var sb = new StringBuilder();
            for (int r = R1; r <= r2; r++)
            {
                for (int c = C1; c <= c2; c++)
                {
                    if (c > C1) sb.Append('\t');
                    var cell = Sheet.Xl.Cell(r, c);
                    string t;
                    try { t = cell.GetFormattedString(); } catch { t = ConstantText(cell); }
                    if (t.IndexOf('\n') >= 0 || t.IndexOf('\t') >= 0) t = "\"" + t.Replace("\"", "\"\"") + "\"";
                    sb.Append(t);
                }
                sb.Append("\r\n");
            }
            return sb.ToString();
        }

        /// <summary>Pastes the clipboard's text from the first cell (rows on lines, cells split by tabs).</summary>
        public object Paste() => PasteSpecial();

        public object PasteSpecial(object Paste = null, object Operation = null, object SkipBlanks = null, object Transpose = null)
        {
            Sheet.PutDelimited(R1, C1, X.ClipboardText(), '\t', false);
            return true;
        }

        /// <summary>Splits each cell's text on the chosen delimiters into the cells to its right (or from Destination).</summary>
        public object TextToColumns(object Destination = null, object DataType = null, object TextQualifier = null,
            object ConsecutiveDelimiter = null, object Tab = null, object Semicolon = null, object Comma = null,
            object Space = null, object Other = null, object OtherChar = null, object FieldInfo = null,
            object DecimalSeparator = null, object ThousandsSeparator = null, object TrailingMinusNumbers = null)
        {
            var seps = new List<char>();
            if (X.Bool(Tab, true)) seps.Add('\t');
            if (X.Bool(Semicolon, false)) seps.Add(';');
            if (X.Bool(Comma, false)) seps.Add(',');
            if (X.Bool(Space, false)) seps.Add(' ');
            if (X.Bool(Other, false) && !X.Missing(OtherChar) && Convert.ToString(OtherChar).Length > 0) seps.Add(Convert.ToString(OtherChar)[0]);
            bool consecutive = X.Bool(ConsecutiveDelimiter, false);
            var dest = X.Missing(Destination) ? null : (Range)Destination;
            int lastRow = R2;
            if (WholeCols) { var u = Sheet.Xl.RangeUsed(XLCellsUsedOptions.Contents); lastRow = u == null ? 0 : u.RangeAddress.LastAddress.RowNumber; }
            for (int r = R1; r <= lastRow; r++)
            {
                var cell = Sheet.Xl.Cell(r, C1);
                if (cell.IsEmpty() || cell.HasFormula) continue;
                string t = cell.GetString();
                var parts = t.Split(seps.ToArray(), consecutive ? StringSplitOptions.RemoveEmptyEntries : StringSplitOptions.None);
                int tr = dest == null ? r : dest.R1 + (r - R1), tc = dest == null ? C1 : dest.C1;
                for (int k = 0; k < parts.Length; k++)
                {
                    var target = Sheet.Xl.Cell(tr, tc + k);
                    if (parts[k].Length == 0) target.Clear(XLClearOptions.Contents); else PutTyped(target, parts[k]);
                }
            }
            return true;
        }

        public object Insert(object Shift = null, object CopyOrigin = null)
        {
            if (Kind == RangeKind.Columns || WholeCols) Sheet.Xl.Column(C1).InsertColumnsBefore(NCols);
            else Sheet.Xl.Row(R1).InsertRowsAbove(NRows);
            return true;
        }

        public object Delete(object Shift = null)
        {
            if (Kind == RangeKind.Columns || WholeCols) Sheet.Xl.Columns(C1, C2).Delete();
            else if (Kind == RangeKind.Rows || WholeRows) Sheet.Xl.Rows(R1, R2).Delete();
            else XlRange.Delete(XLShiftDeletedCells.ShiftCellsUp);
            return true;
        }

        public object Sort(object Key1 = null, object Order1 = null, object Key2 = null, object Type = null, object Order2 = null,
            object Key3 = null, object Order3 = null, object Header = null)
        {
            int col = X.Missing(Key1) ? 1 : ((Range)Key1).C1 - C1 + 1;
            bool desc = X.Int(Order1, 1) == 2;
            XlRange.Sort(col, desc ? XLSortOrder.Descending : XLSortOrder.Ascending);
            return true;
        }

        public object Find(object What, object After = null, object LookIn = null, object LookAt = null, object SearchOrder = null,
            object SearchDirection = null, object MatchCase = null, object MatchByte = null, object SearchFormat = null)
        {
            string w = Convert.ToString(What);
            bool whole = X.Int(LookAt, 2) == 1;
            foreach (var c in UsedCells())
            {
                string t = ConstantText(c);
                if (whole ? string.Equals(t, w, StringComparison.OrdinalIgnoreCase) : t.IndexOf(w, StringComparison.OrdinalIgnoreCase) >= 0)
                    return Cell(c.Address.RowNumber, c.Address.ColumnNumber);
            }
            return null;
        }

        public object PrintOut(object From = null, object To = null, object Copies = null, object Preview = null) => true;
    }

    /// <summary>Range.Font (also used for a chart element's font, then kept in memory only).</summary>
    public class Font
    {
        private readonly Range r;
        internal Font(Range range) { r = range; }
        internal Font() { }
        private object bold = false, italic = false, size = 10.0, name = "Arial", colorIndex = (int)XlColorIndex.xlColorIndexAutomatic, color = 0, underline = (int)XlUnderlineStyle.xlUnderlineStyleNone;
        private IXLStyle S => r.FirstStyle;

        public object Bold { get => r == null ? bold : S.Font.Bold; set { if (r == null) bold = value; else r.Style(s => s.Font.Bold = Convert.ToBoolean(value)); } }
        public object Italic { get => r == null ? italic : S.Font.Italic; set { if (r == null) italic = value; else r.Style(s => s.Font.Italic = Convert.ToBoolean(value)); } }
        public object Size { get => r == null ? size : S.Font.FontSize; set { if (r == null) size = value; else r.Style(s => s.Font.FontSize = Convert.ToDouble(value)); } }
        public object Name { get => r == null ? name : S.Font.FontName; set { if (r == null) name = value; else r.Style(s => s.Font.FontName = Convert.ToString(value)); } }
        public object Underline
        {
            get => r == null ? underline : (S.Font.Underline == XLFontUnderlineValues.None ? (int)XlUnderlineStyle.xlUnderlineStyleNone : (int)XlUnderlineStyle.xlUnderlineStyleSingle);
            set
            {
                if (r == null) { underline = value; return; }
                int v = value is bool b ? (b ? 2 : -4142) : Convert.ToInt32(value);
                var u = v == (int)XlUnderlineStyle.xlUnderlineStyleNone || v == 0 ? XLFontUnderlineValues.None : v == (int)XlUnderlineStyle.xlUnderlineStyleDouble ? XLFontUnderlineValues.Double : XLFontUnderlineValues.Single;
                r.Style(s => s.Font.Underline = u);
            }
        }
        public object ColorIndex
        {
            get => r == null ? colorIndex : Colors.IndexOf(S.Font.FontColor);
            set { if (r == null) colorIndex = value; else { var c = Colors.FromIndex(Convert.ToInt32(value)); r.Style(s => s.Font.FontColor = c ?? XLColor.Black); } }
        }
        public object Color
        {
            get => r == null ? color : Colors.ToBgr(S.Font.FontColor);
            set { if (r == null) color = value; else r.Style(s => s.Font.FontColor = Colors.FromBgr(Convert.ToInt32(value))); }
        }
        public object Strikethrough { get => r != null && S.Font.Strikethrough; set { if (r != null) r.Style(s => s.Font.Strikethrough = Convert.ToBoolean(value)); } }
        public object FontStyle
        {
            get => (Convert.ToBoolean(Bold) ? "Bold " : "") + (Convert.ToBoolean(Italic) ? "Italic" : "");
            set { string v = Convert.ToString(value); Bold = v.IndexOf("Bold", StringComparison.OrdinalIgnoreCase) >= 0; Italic = v.IndexOf("Italic", StringComparison.OrdinalIgnoreCase) >= 0; }
        }
        public object Shadow { get; set; } = false;
        public object Superscript { get; set; } = false;
        public object Subscript { get; set; } = false;
        public object Background { get; set; } = -4105;
    }

    public class Interior
    {
        private readonly Range r;
        internal Interior(Range range) { r = range; }
        internal Interior() { }
        private object colorIndex = (int)XlColorIndex.xlColorIndexNone, color = 16777215, pattern = (int)Constants.xlSolid;
        public object ColorIndex
        {
            get => r == null ? colorIndex : (r.FirstStyle.Fill.PatternType == XLFillPatternValues.None ? (int)XlColorIndex.xlColorIndexNone : Colors.IndexOf(r.FirstStyle.Fill.BackgroundColor));
            set
            {
                if (r == null) { colorIndex = value; return; }
                int v = Convert.ToInt32(value);
                var c = Colors.FromIndex(v);
                if (c == null) r.Style(s => s.Fill.PatternType = XLFillPatternValues.None);
                else r.Style(s => { s.Fill.PatternType = XLFillPatternValues.Solid; s.Fill.BackgroundColor = c; });
            }
        }
        public object Color
        {
            get => r == null ? color : Colors.ToBgr(r.FirstStyle.Fill.BackgroundColor);
            set
            {
                if (r == null) { color = value; return; }
                var c = Colors.FromBgr(Convert.ToInt32(value));
                r.Style(s => { s.Fill.PatternType = XLFillPatternValues.Solid; s.Fill.BackgroundColor = c; });
            }
        }
        public object Pattern
        {
            get => r == null ? pattern : (r.FirstStyle.Fill.PatternType == XLFillPatternValues.None ? (int)Constants.xlNone : (int)Constants.xlSolid);
            set
            {
                if (r == null) { pattern = value; return; }
                int v = Convert.ToInt32(value);
                if (v == (int)Constants.xlNone) r.Style(s => s.Fill.PatternType = XLFillPatternValues.None);
                else if (v == (int)Constants.xlSolid) r.Style(s => s.Fill.PatternType = XLFillPatternValues.Solid);
            }
        }
        public object PatternColorIndex { get; set; } = (int)Constants.xlAutomatic;
        public object PatternColor { get; set; } = 0;
    }

    public class Borders : IEnumerable
    {
        private readonly Range r;
        internal Borders(Range range) { r = range; }
        [IndexerName("Item")]
        public Border this[XlBordersIndex Index] => new Border(r, Index);
        public int Count => 6;
        private IEnumerable<Border> All => new[] { XlBordersIndex.xlEdgeLeft, XlBordersIndex.xlEdgeTop, XlBordersIndex.xlEdgeBottom, XlBordersIndex.xlEdgeRight, XlBordersIndex.xlInsideVertical, XlBordersIndex.xlInsideHorizontal }.Select(i => new Border(r, i));
        public object LineStyle { get => this[XlBordersIndex.xlEdgeTop].LineStyle; set { foreach (var b in All) b.LineStyle = value; } }
        public object Weight { get => this[XlBordersIndex.xlEdgeTop].Weight; set { foreach (var b in All) b.Weight = value; } }
        public object ColorIndex { get => this[XlBordersIndex.xlEdgeTop].ColorIndex; set { foreach (var b in All) b.ColorIndex = value; } }
        public object Color { get => this[XlBordersIndex.xlEdgeTop].Color; set { foreach (var b in All) b.Color = value; } }
        public object Value { get => LineStyle; set => LineStyle = value; }
        public IEnumerator GetEnumerator() => All.GetEnumerator();
    }

    /// <summary>One edge (or the inside lines) of a range; line style and weight map to the sheet's border styles.</summary>
    public class Border
    {
        private readonly Range r;
        private readonly XlBordersIndex idx;
        internal Border(Range range, XlBordersIndex index) { r = range; idx = index; }
        internal Border() { }
        private object ls = (int)XlLineStyle.xlContinuous, wt = (int)XlBorderWeight.xlThin, ci = (int)XlColorIndex.xlColorIndexAutomatic, col = 0;

        internal static XLBorderStyleValues ToXl(int lineStyle, int weight)
        {
            switch (lineStyle)
            {
                case (int)XlLineStyle.xlLineStyleNone: return XLBorderStyleValues.None;
                case (int)XlLineStyle.xlDouble: return XLBorderStyleValues.Double;
                case (int)XlLineStyle.xlDash: return weight == (int)XlBorderWeight.xlMedium ? XLBorderStyleValues.MediumDashed : XLBorderStyleValues.Dashed;
                case (int)XlLineStyle.xlDot: return XLBorderStyleValues.Dotted;
                case (int)XlLineStyle.xlDashDot: return weight == (int)XlBorderWeight.xlMedium ? XLBorderStyleValues.MediumDashDot : XLBorderStyleValues.DashDot;
                case (int)XlLineStyle.xlDashDotDot: return weight == (int)XlBorderWeight.xlMedium ? XLBorderStyleValues.MediumDashDotDot : XLBorderStyleValues.DashDotDot;
                case (int)XlLineStyle.xlSlantDashDot: return XLBorderStyleValues.SlantDashDot;
                default:
                    switch (weight)
                    {
                        case (int)XlBorderWeight.xlHairline: return XLBorderStyleValues.Hair;
                        case (int)XlBorderWeight.xlMedium: return XLBorderStyleValues.Medium;
                        case (int)XlBorderWeight.xlThick: return XLBorderStyleValues.Thick;
                        default: return XLBorderStyleValues.Thin;
                    }
            }
        }

        internal static void FromXl(XLBorderStyleValues v, out int lineStyle, out int weight)
        {
            weight = (int)XlBorderWeight.xlThin; lineStyle = (int)XlLineStyle.xlContinuous;
            switch (v)
            {
                case XLBorderStyleValues.None: lineStyle = (int)XlLineStyle.xlLineStyleNone; break;
                case XLBorderStyleValues.Double: lineStyle = (int)XlLineStyle.xlDouble; weight = (int)XlBorderWeight.xlThick; break;
                case XLBorderStyleValues.Dashed: lineStyle = (int)XlLineStyle.xlDash; break;
                case XLBorderStyleValues.MediumDashed: lineStyle = (int)XlLineStyle.xlDash; weight = (int)XlBorderWeight.xlMedium; break;
                case XLBorderStyleValues.Dotted: lineStyle = (int)XlLineStyle.xlDot; break;
                case XLBorderStyleValues.DashDot: lineStyle = (int)XlLineStyle.xlDashDot; break;
                case XLBorderStyleValues.MediumDashDot: lineStyle = (int)XlLineStyle.xlDashDot; weight = (int)XlBorderWeight.xlMedium; break;
                case XLBorderStyleValues.DashDotDot: lineStyle = (int)XlLineStyle.xlDashDotDot; break;
                case XLBorderStyleValues.MediumDashDotDot: lineStyle = (int)XlLineStyle.xlDashDotDot; weight = (int)XlBorderWeight.xlMedium; break;
                case XLBorderStyleValues.SlantDashDot: lineStyle = (int)XlLineStyle.xlSlantDashDot; break;
                case XLBorderStyleValues.Hair: weight = (int)XlBorderWeight.xlHairline; break;
                case XLBorderStyleValues.Medium: weight = (int)XlBorderWeight.xlMedium; break;
                case XLBorderStyleValues.Thick: weight = (int)XlBorderWeight.xlThick; break;
            }
        }

        private XLBorderStyleValues Current()
        {
            var b = r.FirstStyle.Border;
            switch (idx)
            {
                case XlBordersIndex.xlEdgeTop: case XlBordersIndex.xlInsideHorizontal: return b.TopBorder;
                case XlBordersIndex.xlEdgeBottom: return b.BottomBorder;
                case XlBordersIndex.xlEdgeLeft: case XlBordersIndex.xlInsideVertical: return b.LeftBorder;
                case XlBordersIndex.xlEdgeRight: return b.RightBorder;
                default: return b.DiagonalBorder;
            }
        }

        private void Apply(Action<IXLBorder, bool> set)
        {
            // set(border, isHorizontalEdgeSide) applied to the cells along the edge.
            var ws = r.Sheet.Xl;
            int r2 = r.WholeCols ? Math.Max(r.R1, (ws.RangeUsed()?.RangeAddress.LastAddress.RowNumber ?? r.R1)) : r.R2;
            int c2 = r.WholeRows ? Math.Max(r.C1, (ws.RangeUsed()?.RangeAddress.LastAddress.ColumnNumber ?? r.C1)) : r.C2;
            switch (idx)
            {
                case XlBordersIndex.xlEdgeTop: set(ws.Range(r.R1, r.C1, r.R1, c2).Style.Border, true); break;
                case XlBordersIndex.xlEdgeBottom: set(ws.Range(r2, r.C1, r2, c2).Style.Border, true); break;
                case XlBordersIndex.xlEdgeLeft: set(ws.Range(r.R1, r.C1, r2, r.C1).Style.Border, false); break;
                case XlBordersIndex.xlEdgeRight: set(ws.Range(r.R1, c2, r2, c2).Style.Border, false); break;
                case XlBordersIndex.xlInsideHorizontal: if (r2 > r.R1) set(ws.Range(r.R1 + 1, r.C1, r2, c2).Style.Border, true); break;
                case XlBordersIndex.xlInsideVertical: if (c2 > r.C1) set(ws.Range(r.R1, r.C1 + 1, r2, c2).Style.Border, false); break;
                default: set(ws.Range(r.R1, r.C1, r2, c2).Style.Border, true); break;
            }
        }

        private void SetStyle(XLBorderStyleValues v)
        {
            switch (idx)
            {
                case XlBordersIndex.xlEdgeTop: case XlBordersIndex.xlInsideHorizontal: Apply((b, h) => b.TopBorder = v); break;
                case XlBordersIndex.xlEdgeBottom: Apply((b, h) => b.BottomBorder = v); break;
                case XlBordersIndex.xlEdgeLeft: case XlBordersIndex.xlInsideVertical: Apply((b, h) => b.LeftBorder = v); break;
                case XlBordersIndex.xlEdgeRight: Apply((b, h) => b.RightBorder = v); break;
                default: Apply((b, h) => { b.DiagonalBorder = v; if (idx == XlBordersIndex.xlDiagonalUp) b.DiagonalUp = true; else b.DiagonalDown = true; }); break;
            }
        }

        private void SetColor(XLColor c)
        {
            switch (idx)
            {
                case XlBordersIndex.xlEdgeTop: case XlBordersIndex.xlInsideHorizontal: Apply((b, h) => b.TopBorderColor = c); break;
                case XlBordersIndex.xlEdgeBottom: Apply((b, h) => b.BottomBorderColor = c); break;
                case XlBordersIndex.xlEdgeLeft: case XlBordersIndex.xlInsideVertical: Apply((b, h) => b.LeftBorderColor = c); break;
                case XlBordersIndex.xlEdgeRight: Apply((b, h) => b.RightBorderColor = c); break;
                default: Apply((b, h) => b.DiagonalBorderColor = c); break;
            }
        }

        public object LineStyle
        {
            get { if (r == null) return ls; FromXl(Current(), out int l, out _); return l; }
            set
            {
                if (r == null) { ls = value; return; }
                FromXl(Current(), out _, out int w);
                if (Current() == XLBorderStyleValues.None) w = (int)XlBorderWeight.xlThin;
                SetStyle(ToXl(Convert.ToInt32(value), w));
            }
        }
        public object Weight
        {
            get { if (r == null) return wt; FromXl(Current(), out _, out int w); return w; }
            set
            {
                if (r == null) { wt = value; return; }
                FromXl(Current(), out int l, out _);
                SetStyle(ToXl(l, Convert.ToInt32(value)));
            }
        }
        public object ColorIndex
        {
            get => r == null ? ci : (int)XlColorIndex.xlColorIndexAutomatic;
            set { if (r == null) { ci = value; return; } var c = Colors.FromIndex(Convert.ToInt32(value)); if (c != null) SetColor(c); }
        }
        public object Color
        {
            get => col;
            set { col = value; if (r != null) SetColor(Colors.FromBgr(Convert.ToInt32(value))); }
        }
    }

    /// <summary>Range.Characters / a chart title's characters: the text they cover.</summary>
    public class Characters
    {
        private readonly Range r;
        private readonly int start, length;
        private readonly Func<string> get;
        private readonly Action<string> set;
        internal Characters(Range range, int s, int l) { r = range; start = s; length = l; }
        internal Characters(Func<string> g, Action<string> st) { get = g; set = st; start = 1; length = -1; }
        private Font font;

        private string Whole { get => r != null ? Convert.ToString(r.Sheet.Xl.Cell(r.R1, r.C1).GetString()) : (get() ?? ""); set { if (r != null) Range.PutTyped(r.TopLeft, value); else set(value); } }
        public string Text
        {
            get
            {
                string w = Whole;
                if (start > w.Length) return "";
                return length < 0 ? w.Substring(start - 1) : w.Substring(start - 1, Math.Min(length, w.Length - start + 1));
            }
            set
            {
                string w = Whole;
                if (start == 1 && length < 0) { Whole = value; return; }
                string before = w.Substring(0, Math.Min(start - 1, w.Length));
                string after = length < 0 || start - 1 + length >= w.Length ? "" : w.Substring(start - 1 + length);
                Whole = before + value + after;
            }
        }
        public string Caption { get => Text; set => Text = value; }
        public int Count => Text.Length;
        public Font Font => font ?? (font = r != null ? new Font(r) : new Font());
        public object Insert(string String) { Text = String; return true; }
        public object Delete() { Text = ""; return true; }
    }

    /// <summary>Excel's 56-colour palette (ColorIndex) and BGR colour numbers.</summary>
    internal static class Colors
    {
        internal static XLColor FromIndex(int i)
        {
            if (i < 1 || i > 56) return null;
            return XLColor.FromIndex(i + 7);
        }
        internal static int IndexOf(XLColor c)
        {
            try
            {
                if (c.ColorType == XLColorType.Indexed) { int i = c.Indexed - 7; return i >= 1 && i <= 56 ? i : (int)XlColorIndex.xlColorIndexAutomatic; }
                for (int i = 1; i <= 56; i++) if (XLColor.FromIndex(i + 7).Color.ToArgb() == c.Color.ToArgb()) return i;
            }
            catch { }
            return (int)XlColorIndex.xlColorIndexAutomatic;
        }
        internal static XLColor FromBgr(int bgr) => XLColor.FromArgb(bgr & 0xFF, (bgr >> 8) & 0xFF, (bgr >> 16) & 0xFF);
        internal static int ToBgr(XLColor c)
        {
            try { var k = c.Color; return k.R | (k.G << 8) | (k.B << 16); } catch { return 0; }
        }
    }
}
