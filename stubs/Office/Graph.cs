// Stand-in for the Office object model: MS Graph (Microsoft.Office.Interop.Graph), the chart object on
// this project's question slides (014). A Chart keeps its DataSheet cells, chart type, series (read from
// the datasheet: one per row, or per column with PlotBy = xlColumns), axes, legend, titles and data
// labels; the saved presentation lists them (PowerPointFile.cs). Nothing is drawn.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.CompilerServices;
using XL = Microsoft.Office.Interop.Excel;

namespace Microsoft.Office.Interop.Graph
{
    /// <summary>The Graph server of one chart: its datasheet and PlotBy.</summary>
    public class Application
    {
        internal Application(Chart c) { Chart = c; DataSheet = new DataSheet(this); }
        public Chart Chart { get; }
        public DataSheet DataSheet { get; }
        public XlRowCol PlotBy { get; set; } = XlRowCol.xlRows;
        public bool HasAutoFormat { get; set; }
        public bool Visible { get; set; }
        public string Version => "14.0";
        public object Parent => Chart;
        public void Update() { }
        public void Quit() { }
        public void ChartWizard(object Source = null, object Gallery = null, object Format = null, object PlotBy = null,
            object CategoryLabels = null, object SeriesLabels = null, object HasLegend = null, object Title = null,
            object CategoryTitle = null, object ValueTitle = null, object ExtraTitle = null)
        {
            if (Gallery != null && !(Gallery is System.Reflection.Missing)) Chart.ChartType = (XlChartType)Convert.ToInt32(Gallery);
            if (PlotBy != null && !(PlotBy is System.Reflection.Missing)) this.PlotBy = (XlRowCol)Convert.ToInt32(PlotBy);
            if (HasLegend != null && !(HasLegend is System.Reflection.Missing)) Chart.HasLegend = Convert.ToBoolean(HasLegend);
            if (Title != null && !(Title is System.Reflection.Missing)) { Chart.HasTitle = true; Chart.ChartTitle.Text = Convert.ToString(Title); }
        }
    }

    /// <summary>The datasheet: row 1 holds the column headings, column 1 the row headings, data from (2, 2).</summary>
    public class DataSheet
    {
        internal readonly Application App;
        internal readonly Dictionary<long, object> Cells_ = new Dictionary<long, object>();
        internal readonly HashSet<int> ExcludedRows = new HashSet<int>(), ExcludedCols = new HashSet<int>();
        internal DataSheet(Application a)
        {
            App = a;
            string[] cols = { "1st Qtr", "2nd Qtr", "3rd Qtr", "4th Qtr" };
            string[] rows = { "East", "West", "North" };
            double[,] v = { { 20.4, 27.4, 90, 20.4 }, { 30.6, 38.6, 34.6, 31.6 }, { 45.9, 46.9, 45, 43.9 } };
            for (int c = 0; c < 4; c++) Put(1, c + 2, cols[c]);
            for (int r = 0; r < 3; r++) { Put(r + 2, 1, rows[r]); for (int c = 0; c < 4; c++) Put(r + 2, c + 2, v[r, c]); }
        }
        internal static long Key(int r, int c) => ((long)r << 20) | (uint)c;
        internal object Get(int r, int c) => Cells_.TryGetValue(Key(r, c), out var v) ? v : null;
        internal void Put(int r, int c, object v)
        {
            if (v == null || v is System.Reflection.Missing || (v is string s && s.Length == 0)) Cells_.Remove(Key(r, c));
            else if (v is string t && double.TryParse(t, NumberStyles.Float, CultureInfo.CurrentCulture, out double d)) Cells_[Key(r, c)] = d;
            else if (v is int || v is short || v is long || v is float || v is decimal || v is byte) Cells_[Key(r, c)] = Convert.ToDouble(v);
            else Cells_[Key(r, c)] = v;
        }
        internal int LastRow => Cells_.Count == 0 ? 1 : Cells_.Keys.Max(k => (int)(k >> 20));
        internal int LastCol => Cells_.Count == 0 ? 1 : Cells_.Keys.Max(k => (int)(k & 0xFFFFF));

        public Range Cells => new Range(this, 1, 1, 4000, 4000);
        public Range Rows => new Range(this, 1, 1, 4000, 4000, 1);
        public Range Columns => new Range(this, 1, 1, 4000, 4000, 2);
        /// <summary>Range("A1") is the first data cell (Cells(2, 2)); row 0 ("A0") holds the column headings.</summary>
        public Range Range(object Range1, object Range2 = null)
        {
            int[] a = Parse(Convert.ToString(Range1));
            if (Range2 != null && !(Range2 is System.Reflection.Missing))
            {
                int[] b = Parse(Convert.ToString(Range2));
                a = new[] { Math.Min(a[0], b[0]), Math.Min(a[1], b[1]), Math.Max(a[2], b[2]), Math.Max(a[3], b[3]) };
            }
            return new Range(this, a[0], a[1], Math.Min(a[2], 4000), Math.Min(a[3], 4000));
        }
        private static int[] Parse(string a)
        {
            var parts = a.Replace("$", "").Trim().Split(':');
            int[] Ref(string s)
            {
                s = s.Trim();
                // "0" before the row number names the row-heading column: "010" is column 0, row 10.
                if (s.Length > 1 && s[0] == '0' && s.All(char.IsDigit)) return new[] { int.Parse(s.Substring(1)) + 1, 1 };
                var m = System.Text.RegularExpressions.Regex.Match(s.Trim(), "^([A-Za-z]*)([0-9]*)$");
                if (!m.Success) throw new ArgumentException("Not a cell reference: " + s);
                int c = m.Groups[1].Value.Length == 0 ? 0 : XL.Range.ColNumber(m.Groups[1].Value) + 1;
                int r = m.Groups[2].Value.Length == 0 ? 0 : int.Parse(m.Groups[2].Value) + 1;
                return new[] { r, c };
            }
            var p1 = Ref(parts[0]); var p2 = parts.Length > 1 ? Ref(parts[1]) : p1;
            int r1 = p1[0], c1 = p1[1], r2 = p2[0], c2 = p2[1];
            if (r1 == 0) { r1 = 1; r2 = 4000; }
            if (c1 == 0) { c1 = 1; c2 = 4000; }
            return new[] { Math.Min(r1, r2), Math.Min(c1, c2), Math.Max(r1, r2), Math.Max(c1, c2) };
        }
        public Font Font { get; } = new Font();
        public object Parent => App;
        public void Activate() { }
    }

    /// <summary>Cells of the datasheet; Include on whole rows/columns leaves them out of the chart.</summary>
    public class Range : IEnumerable
    {
        private readonly DataSheet ds;
        internal readonly int R1, C1, R2, C2, Kind;
        internal Range(DataSheet d, int r1, int c1, int r2, int c2, int kind = 0) { ds = d; R1 = r1; C1 = c1; R2 = r2; C2 = c2; Kind = kind; }
        [IndexerName("Item")]
        public object this[object RowIndex, object ColumnIndex = null]
        {
            get => At(RowIndex, ColumnIndex);
            set => At(RowIndex, ColumnIndex).Value = value;
        }
        private Range At(object RowIndex, object ColumnIndex)
        {
            if (ColumnIndex == null || ColumnIndex is System.Reflection.Missing)
            {
                int i = Convert.ToInt32(RowIndex);
                if (Kind == 1) return new Range(ds, R1 + i - 1, C1, R1 + i - 1, C2, 1);
                if (Kind == 2) return new Range(ds, R1, C1 + i - 1, R2, C1 + i - 1, 2);
                int w = C2 - C1 + 1;
                int r = R1 + (i - 1) / w, c = C1 + (i - 1) % w;
                return new Range(ds, r, c, r, c);
            }
            int rr = R1 + Convert.ToInt32(RowIndex) - 1, cc = C1 + Convert.ToInt32(ColumnIndex) - 1;
            return new Range(ds, rr, cc, rr, cc);
        }
        public object Value
        {
            get
            {
                if (R1 == R2 && C1 == C2) return ds.Get(R1, C1);
                var a = new object[R2 - R1 + 1, C2 - C1 + 1];
                for (int r = R1; r <= Math.Min(R2, ds.LastRow); r++) for (int c = C1; c <= Math.Min(C2, ds.LastCol); c++) a[r - R1, c - C1] = ds.Get(r, c);
                return a;
            }
            set
            {
                if (value is Array arr && arr.Rank == 2)
                {
                    for (int r = 0; r < arr.GetLength(0); r++) for (int c = 0; c < arr.GetLength(1); c++)
                            ds.Put(R1 + r, C1 + c, arr.GetValue(arr.GetLowerBound(0) + r, arr.GetLowerBound(1) + c));
                    return;
                }
                for (int r = R1; r <= Math.Min(R2, R1 + 500); r++) for (int c = C1; c <= Math.Min(C2, C1 + 500); c++) ds.Put(r, c, value);
            }
        }
        public object Formula { get => Value; set => Value = value; }
        public string Text => Convert.ToString(ds.Get(R1, C1), CultureInfo.CurrentCulture) ?? "";
        public object NumberFormat { get; set; } = "General";
        public Font Font { get; } = new Font();
        public Range Cells => new Range(ds, R1, C1, R2, C2);
        public Range Rows => new Range(ds, R1, C1, R2, C2, 1);
        public Range Columns => new Range(ds, R1, C1, R2, C2, 2);
        public int Row => R1;
        public int Column => C1;
        public int Count => Kind == 1 ? R2 - R1 + 1 : Kind == 2 ? C2 - C1 + 1 : (R2 - R1 + 1) * (C2 - C1 + 1);
        /// <summary>Whether these rows/columns are plotted.</summary>
        public object Include
        {
            get => Kind == 2 ? !ds.ExcludedCols.Contains(C1) : !ds.ExcludedRows.Contains(R1);
            set
            {
                bool inc = Convert.ToBoolean(value);
                if (Kind == 2) for (int c = C1; c <= C2; c++) { if (inc) ds.ExcludedCols.Remove(c); else ds.ExcludedCols.Add(c); }
                else for (int r = R1; r <= R2; r++) { if (inc) ds.ExcludedRows.Remove(r); else ds.ExcludedRows.Add(r); }
            }
        }
        public object ColumnWidth { get; set; } = 9;
        public void ClearContents() { foreach (var k in ds.Cells_.Keys.ToList()) { int r = (int)(k >> 20), c = (int)(k & 0xFFFFF); if (r >= R1 && r <= R2 && c >= C1 && c <= C2) ds.Cells_.Remove(k); } }
        public void Clear() => ClearContents();
        public void Delete(object Shift = null)
        {
            if (Kind == 1 || (C1 == 1 && C2 >= 4000)) Shift_(rows: true);
            else if (Kind == 2 || (R1 == 1 && R2 >= 4000)) Shift_(rows: false);
            else ClearContents();
        }
        private void Shift_(bool rows)
        {
            int n = rows ? R2 - R1 + 1 : C2 - C1 + 1;
            var old = ds.Cells_.ToList();
            ds.Cells_.Clear();
            foreach (var kv in old)
            {
                int r = (int)(kv.Key >> 20), c = (int)(kv.Key & 0xFFFFF);
                if (rows) { if (r >= R1 && r <= R2) continue; if (r > R2) r -= n; }
                else { if (c >= C1 && c <= C2) continue; if (c > C2) c -= n; }
                ds.Cells_[DataSheet.Key(r, c)] = kv.Value;
            }
        }
        public void Insert(object Shift = null)
        {
            bool rows = Kind == 1;
            int n = rows ? R2 - R1 + 1 : C2 - C1 + 1;
            var old = ds.Cells_.ToList();
            ds.Cells_.Clear();
            foreach (var kv in old)
            {
                int r = (int)(kv.Key >> 20), c = (int)(kv.Key & 0xFFFFF);
                if (rows && r >= R1) r += n;
                if (!rows && c >= C1) c += n;
                ds.Cells_[DataSheet.Key(r, c)] = kv.Value;
            }
        }
        public void Select() { }
        /// <summary>Pastes the clipboard's text from this range's first cell: lines are rows, tabs split the cells.</summary>
        public void Paste(object Link = null)
        {
            var lines = XL.X.ClipboardText().Replace("\r\n", "\n").Replace('\r', '\n').Split('\n').ToList();
            if (lines.Count > 0 && lines[lines.Count - 1] == "") lines.RemoveAt(lines.Count - 1);
            for (int i = 0; i < lines.Count; i++)
            {
                var f = lines[i].Split('\t');
                for (int j = 0; j < f.Length; j++) ds.Put(R1 + i, C1 + j, f[j]);
            }
        }
        public IEnumerator GetEnumerator()
        {
            for (int r = R1; r <= Math.Min(R2, ds.LastRow); r++) for (int c = C1; c <= Math.Min(C2, ds.LastCol); c++) yield return new Range(ds, r, c, r, c);
        }
    }

    /// <summary>A Graph chart: type, series (from the datasheet), axes, legend, titles.</summary>
    public class Chart
    {
        private readonly Dictionary<int, Axis> axes = new Dictionary<int, Axis>();
        private readonly Dictionary<int, Series> series = new Dictionary<int, Series>();
        private ChartTitle title;
        public Chart() { Application = new Application(this); HasAxis = new HasAxisFlags(this); Group = new ChartGroup(this); }
        public Application Application { get; }
        public XlChartType ChartType { get; set; } = XlChartType.xlColumnClustered;
        public bool HasLegend { get; set; } = true;
        public bool HasTitle { get; set; }
        public bool HasDataTable { get; set; }
        public Legend Legend { get; } = new Legend();
        public ChartTitle ChartTitle { get { HasTitle = true; return title ?? (title = new ChartTitle()); } }
        internal string TitleText => HasTitle && title != null ? title.Text : "";
        public PlotArea PlotArea { get; } = new PlotArea();
        public ChartArea ChartArea { get; } = new ChartArea();
        public Walls Walls { get; } = new Walls();
        public Walls Floor { get; } = new Walls();
        public DataTable DataTable { get; } = new DataTable();
        public HasAxisFlags HasAxis { get; }
        public object GapDepth { get; set; } = 150;
        public object DepthPercent { get; set; } = 100;
        public object Elevation { get; set; } = 15;
        public object Rotation { get; set; } = 20;
        public object Perspective { get; set; } = 30;
        public object RightAngleAxes { get; set; } = true;
        public object AutoScaling { get; set; } = true;
        public object HeightPercent { get; set; } = 100;
        public object BarShape { get; set; } = XlBarShape.xlBox;
        public object DisplayBlanksAs { get; set; } = XlDisplayBlanksAs.xlNotPlotted;
        public object WallsAndGridlines2D { get; set; } = false;
        public float Width { get; set; } = 480;
        public float Height { get; set; } = 288;
        public float Top { get; set; }
        public float Left { get; set; }
        public string Name { get; set; } = "Chart";
        public object Parent => null;

        public object Axes(object Type = null, object AxisGroup = null)
        {
            int g = AxisGroup == null || AxisGroup is System.Reflection.Missing ? 1 : Convert.ToInt32(AxisGroup);
            if (Type == null || Type is System.Reflection.Missing) return new Axes(this, g);
            return GetAxis(Convert.ToInt32(Type), g);
        }
        internal Axis GetAxis(int type, int group)
        {
            int k = type * 10 + group;
            if (!axes.TryGetValue(k, out var a)) axes[k] = a = new Axis(type, group);
            return a;
        }
        internal IEnumerable<Axis> AllAxes => axes.Values;

        /// <summary>The plotted rows (PlotBy xlRows) or columns of the datasheet that hold data.</summary>
        internal List<int> SeriesKeys()
        {
            var ds = Application.DataSheet;
            var keys = new List<int>();
            if (Application.PlotBy == XlRowCol.xlRows)
            {
                for (int r = 2; r <= ds.LastRow; r++) if (!ds.ExcludedRows.Contains(r) && Enumerable.Range(1, ds.LastCol).Any(c => ds.Get(r, c) != null)) keys.Add(r);
            }
            else
            {
                for (int c = 2; c <= ds.LastCol; c++) if (!ds.ExcludedCols.Contains(c) && Enumerable.Range(1, ds.LastRow).Any(r => ds.Get(r, c) != null)) keys.Add(c);
            }
            return keys;
        }
        internal Series SeriesAt(int index)
        {
            var keys = SeriesKeys();
            if (index < 1 || index > keys.Count) throw new System.Runtime.InteropServices.COMException("Unable to get the SeriesCollection property: index " + index);
            int key = keys[index - 1];
            if (!series.TryGetValue(key, out var s)) series[key] = s = new Series(this, key);
            return s;
        }

        public object SeriesCollection(object Index = null)
        {
            var c = new SeriesCollection(this);
            return Index == null || Index is System.Reflection.Missing ? (object)c : c[Index];
        }
        public object ChartGroups(object Index = null)
        {
            var g = new ChartGroups(this);
            return Index == null || Index is System.Reflection.Missing ? (object)g : g[Convert.ToInt32(Index)];
        }
        internal readonly ChartGroup Group;
        public object DoughnutGroups(object Index = null) => ChartGroups(Index);
        public void ApplyDataLabels(object Type = null, object LegendKey = null, object AutoText = null, object HasLeaderLines = null,
            object ShowSeriesName = null, object ShowCategoryName = null, object ShowValue = null, object ShowPercentage = null, object ShowBubbleSize = null, object Separator = null)
        {
            for (int i = 1; i <= SeriesKeys().Count; i++) SeriesAt(i).HasDataLabels = !(Type is int t && t == (int)XlDataLabelsType.xlDataLabelsShowNone);
        }
        public void Refresh() { }
        public void Activate() { }
        public void Select() { }
        public void Deselect() { }
        public void Export(string FileName, object FilterName = null, object Interactive = null) { }
        public void SetSourceData(object Source, object PlotBy = null) { if (PlotBy != null && !(PlotBy is System.Reflection.Missing)) Application.PlotBy = (XlRowCol)Convert.ToInt32(PlotBy); }
    }

    public class HasAxisFlags
    {
        private readonly Chart c;
        internal HasAxisFlags(Chart chart) { c = chart; }
        [IndexerName("Item")]
        public object this[object Index1, object Index2 = null]
        {
            get => c.GetAxis(Convert.ToInt32(Index1), Index2 == null || Index2 is System.Reflection.Missing ? 1 : Convert.ToInt32(Index2)).Present;
            set => c.GetAxis(Convert.ToInt32(Index1), Index2 == null || Index2 is System.Reflection.Missing ? 1 : Convert.ToInt32(Index2)).Present = Convert.ToBoolean(value);
        }
    }

    public class Axes : IEnumerable
    {
        private readonly Chart c; private readonly int g;
        internal Axes(Chart chart, int group) { c = chart; g = group; }
        [IndexerName("Item")] public Axis this[object Type, object AxisGroup = null] => c.GetAxis(Convert.ToInt32(Type), AxisGroup == null || AxisGroup is System.Reflection.Missing ? g : Convert.ToInt32(AxisGroup));
        public int Count => 2;
        public IEnumerator GetEnumerator() => new[] { this[1], this[2] }.GetEnumerator();
    }

    public class Axis
    {
        internal readonly int Type, Group;
        internal bool Present = true;
        private AxisTitle title;
        internal Axis(int t, int g) { Type = t; Group = g; }
        public bool HasTitle { get; set; }
        public AxisTitle AxisTitle { get { HasTitle = true; return title ?? (title = new AxisTitle()); } }
        internal string TitleText => HasTitle && title != null ? title.Text : "";
        public object MinimumScale { get; set; } = 0.0;
        public object MaximumScale { get; set; } = 0.0;
        public object MinimumScaleIsAuto { get; set; } = true;
        public object MaximumScaleIsAuto { get; set; } = true;
        public object MajorUnit { get; set; } = 0.0;
        public object MinorUnit { get; set; } = 0.0;
        public object MajorUnitIsAuto { get; set; } = true;
        public object TickLabelPosition { get; set; } = XlTickLabelPosition.xlTickLabelPositionNextToAxis;
        public object MajorTickMark { get; set; } = XlTickMark.xlTickMarkOutside;
        public object MinorTickMark { get; set; } = XlTickMark.xlTickMarkNone;
        public object HasMajorGridlines { get; set; } = false;
        public object HasMinorGridlines { get; set; } = false;
        public object CategoryType { get; set; } = XlCategoryType.xlAutomaticScale;
        public object ScaleType { get; set; } = XlScaleType.xlScaleLinear;
        public object Crosses { get; set; } = XlAxisCrosses.xlAxisCrossesAutomatic;
        public object CrossesAt { get; set; } = 0.0;
        public object ReversePlotOrder { get; set; } = false;
        public object TickLabelSpacing { get; set; } = 1;
        public object HasDisplayUnitLabel { get; set; } = false;
        public XL.Border Border { get; } = new XL.Border();
        public TickLabels TickLabels { get; } = new TickLabels();
        public Gridlines MajorGridlines { get; } = new Gridlines();
        public Gridlines MinorGridlines { get; } = new Gridlines();
        public void Delete() { Present = false; }
        public void Select() { }
    }

    public class TickLabels
    {
        public Font Font { get; } = new Font();
        public object NumberFormat { get; set; } = "General";
        public object Orientation { get; set; } = XlOrientation.xlHorizontal;
        public object Offset { get; set; } = 100;
        public object AutoScaleFont { get; set; } = true;
    }
    public class Gridlines { public XL.Border Border { get; } = new XL.Border(); public void Delete() { } }

    /// <summary>A font of a chart element (kept in memory).</summary>
    public class Font
    {
        public object Name { get; set; } = "Arial";
        public object Size { get; set; } = 10.0;
        public object Bold { get; set; } = false;
        public object Italic { get; set; } = false;
        public object Underline { get; set; } = XlUnderlineStyle.xlUnderlineStyleNone;
        public object Color { get; set; } = 0;
        public object ColorIndex { get; set; } = XlColorIndex.xlColorIndexAutomatic;
        public object Background { get; set; } = -4105;
        public object Shadow { get; set; } = false;
        public object Strikethrough { get; set; } = false;
        public object Superscript { get; set; } = false;
        public object Subscript { get; set; } = false;
        public object FontStyle { get; set; } = "Regular";
        public object OutlineFont { get; set; } = false;
    }

    public class TitleBase
    {
        private string text = "";
        public string Text { get => text; set => text = value ?? ""; }
        public string Caption { get => text; set => text = value ?? ""; }
        public XL.Characters Characters(object Start = null, object Length = null) => new XL.Characters(() => text, v => text = v ?? "");
        public Font Font { get; } = new Font();
        public object Orientation { get; set; } = XlOrientation.xlHorizontal;
        public object Left { get; set; } = 0.0;
        public object Top { get; set; } = 0.0;
        public object AutoScaleFont { get; set; } = true;
        public XL.Border Border { get; } = new XL.Border();
        public XL.Interior Interior { get; } = new XL.Interior();
        public XL.ChartFillFormat Fill { get; } = new XL.ChartFillFormat();
        public object HorizontalAlignment { get; set; } = -4108;
        public object VerticalAlignment { get; set; } = -4108;
        public object Shadow { get; set; } = false;
        public void Delete() { text = ""; }
        public void Select() { }
    }
    public class ChartTitle : TitleBase { }
    public class AxisTitle : TitleBase { }

    public class Legend
    {
        private readonly List<LegendEntry> entries = new List<LegendEntry>();
        public object Position { get; set; } = XlLegendPosition.xlLegendPositionRight;
        public Font Font { get; } = new Font();
        public XL.Border Border { get; } = new XL.Border();
        public XL.Interior Interior { get; } = new XL.Interior();
        public XL.ChartFillFormat Fill { get; } = new XL.ChartFillFormat();
        public object Left { get; set; } = 0.0;
        public object Top { get; set; } = 0.0;
        public object Width { get; set; } = 0.0;
        public object Height { get; set; } = 0.0;
        public object Shadow { get; set; } = false;
        public object AutoScaleFont { get; set; } = true;
        public object IncludeInLayout { get; set; } = true;
        public object LegendEntries(object Index = null)
        {
            var e = new LegendEntries(entries);
            return Index == null || Index is System.Reflection.Missing ? (object)e : e[Convert.ToInt32(Index)];
        }
        public void Delete() { }
        public void Select() { }
    }
    public class LegendEntries : IEnumerable
    {
        private readonly List<LegendEntry> list;
        internal LegendEntries(List<LegendEntry> l) { list = l; }
        public int Count => list.Count;
        [IndexerName("Item")]
        public LegendEntry this[int Index]
        {
            get { while (list.Count < Index) list.Add(new LegendEntry()); return list[Index - 1]; }
        }
        public IEnumerator GetEnumerator() => list.ToList().GetEnumerator();
    }
    public class LegendEntry
    {
        public Font Font { get; } = new Font();
        public object LegendKey => this;
        public object Left => 0.0;
        public object Top => 0.0;
        public object Width => 0.0;
        public object Height => 0.0;
        public void Delete() { }
        public void Select() { }
    }

    public class PlotArea
    {
        public object Left { get; set; } = 7.0;
        public object Top { get; set; } = 7.0;
        public object Width { get; set; } = 400.0;
        public object Height { get; set; } = 250.0;
        public object InsideLeft { get; set; } = 7.0;
        public object InsideTop { get; set; } = 7.0;
        public object InsideWidth { get; set; } = 400.0;
        public object InsideHeight { get; set; } = 250.0;
        public XL.Border Border { get; } = new XL.Border();
        public XL.Interior Interior { get; } = new XL.Interior();
        public XL.ChartFillFormat Fill { get; } = new XL.ChartFillFormat();
        public void ClearFormats() { }
        public void Select() { }
    }
    public class ChartArea
    {
        public Font Font { get; } = new Font();
        public XL.Border Border { get; } = new XL.Border();
        public XL.Interior Interior { get; } = new XL.Interior();
        public XL.ChartFillFormat Fill { get; } = new XL.ChartFillFormat();
        public object AutoScaleFont { get; set; } = true;
        public object Shadow { get; set; } = false;
        public void ClearFormats() { }
        public void Select() { }
    }
    public class Walls
    {
        public XL.Border Border { get; } = new XL.Border();
        public XL.Interior Interior { get; } = new XL.Interior();
        public XL.ChartFillFormat Fill { get; } = new XL.ChartFillFormat();
        public void ClearFormats() { }
    }
    public class DataTable
    {
        public object AutoScaleFont { get; set; } = true;
        public Font Font { get; } = new Font();
        public object ShowLegendKey { get; set; } = false;
        public object HasBorderOutline { get; set; } = true;
    }

    public class ChartGroups : IEnumerable
    {
        private readonly Chart c;
        internal ChartGroups(Chart chart) { c = chart; }
        public int Count => 1;
        [IndexerName("Item")] public ChartGroup this[int Index] => c.Group;
        public IEnumerator GetEnumerator() => new[] { c.Group }.GetEnumerator();
    }
    public class ChartGroup
    {
        private readonly Chart c;
        internal ChartGroup(Chart chart) { c = chart; }
        /// <summary>The chart's series: this stand-in's chart has one chart group.</summary>
        public object SeriesCollection(object Index = null) => c.SeriesCollection(Index);
        public object GapWidth { get; set; } = 150;
        public object Overlap { get; set; } = 0;
        public object VaryByCategories { get; set; } = false;
        public object HasSeriesLines { get; set; } = false;
        public object HasDropLines { get; set; } = false;
        public object HasHiLoLines { get; set; } = false;
        public object HasUpDownBars { get; set; } = false;
        public object DoughnutHoleSize { get; set; } = 50;
        public object FirstSliceAngle { get; set; } = 0;
        public object BubbleScale { get; set; } = 100;
    }

    public class SeriesCollection : IEnumerable
    {
        private readonly Chart c;
        internal SeriesCollection(Chart chart) { c = chart; }
        public int Count => c.SeriesKeys().Count;
        [IndexerName("Item")]
        public Series this[object Index] => Index is string s ? Enumerable.Range(1, Count).Select(i => c.SeriesAt(i)).First(x => x.Name == s) : c.SeriesAt(Convert.ToInt32(Index));
        public IEnumerator GetEnumerator() => Enumerable.Range(1, Count).Select(i => c.SeriesAt(i)).ToList().GetEnumerator();
    }

    /// <summary>One plotted row (or column) of the datasheet.</summary>
    public class Series
    {
        internal readonly Chart Chart;
        internal readonly int Key;
        private readonly Dictionary<int, Point> points = new Dictionary<int, Point>();
        private DataLabels labels;
        internal Series(Chart c, int key) { Chart = c; Key = key; }
        private DataSheet DS => Chart.Application.DataSheet;
        private bool ByRows => Chart.Application.PlotBy == XlRowCol.xlRows;
        public string Name => Convert.ToString(ByRows ? DS.Get(Key, 1) : DS.Get(1, Key), CultureInfo.CurrentCulture) ?? "";
        internal List<int> PointKeys()
        {
            var l = new List<int>();
            if (ByRows) { for (int c = 2; c <= DS.LastCol; c++) if (!DS.ExcludedCols.Contains(c)) l.Add(c); }
            else { for (int r = 2; r <= DS.LastRow; r++) if (!DS.ExcludedRows.Contains(r)) l.Add(r); }
            return l;
        }
        internal object[] ValueList => PointKeys().Select(k => ByRows ? DS.Get(Key, k) : DS.Get(k, Key)).ToArray();
        internal object[] CategoryList => PointKeys().Select(k => ByRows ? DS.Get(1, k) : DS.Get(k, 1)).ToArray();
        public object Values
        {
            get { var v = ValueList; var a = Array.CreateInstance(typeof(object), new[] { v.Length }, new[] { 1 }); for (int i = 0; i < v.Length; i++) a.SetValue(v[i], i + 1); return a; }
        }
        public object XValues
        {
            get { var v = CategoryList; var a = Array.CreateInstance(typeof(object), new[] { v.Length }, new[] { 1 }); for (int i = 0; i < v.Length; i++) a.SetValue(v[i], i + 1); return a; }
        }
        public object ChartType { get => chartType ?? (object)Chart.ChartType; set => chartType = value; }
        private object chartType;
        public bool HasDataLabels { get; set; }
        public object AxisGroup { get; set; } = XlAxisGroup.xlPrimary;
        public object BarShape { get; set; } = XlBarShape.xlBox;
        public object Smooth { get; set; } = false;
        public object MarkerStyle { get; set; } = XlMarkerStyle.xlMarkerStyleAutomatic;
        public object MarkerSize { get; set; } = 5;
        public object Explosion { get; set; } = 0;
        public object Shadow { get; set; } = false;
        public XL.Border Border { get; } = new XL.Border();
        public XL.Interior Interior { get; } = new XL.Interior();
        public XL.ChartFillFormat Fill { get; } = new XL.ChartFillFormat();
        public object DataLabels(object Index = null)
        {
            HasDataLabels = true;
            if (labels == null) labels = new DataLabels(this);
            return Index == null || Index is System.Reflection.Missing ? (object)labels : labels[Convert.ToInt32(Index)];
        }
        internal DataLabels LabelsIfAny => HasDataLabels ? labels : null;
        public object Points(object Index = null)
        {
            if (Index == null || Index is System.Reflection.Missing) return new Points(this);
            return PointAt(Convert.ToInt32(Index));
        }
        internal Point PointAt(int i) { if (!points.TryGetValue(i, out var p)) points[i] = p = new Point(this, i); return p; }
        public void ApplyDataLabels(object Type = null, object LegendKey = null, object AutoText = null, object HasLeaderLines = null,
            object ShowSeriesName = null, object ShowCategoryName = null, object ShowValue = null, object ShowPercentage = null, object ShowBubbleSize = null, object Separator = null)
        { HasDataLabels = !(Type is int t && t == (int)XlDataLabelsType.xlDataLabelsShowNone); }
        public void Delete() { if (ByRows) DS.ExcludedRows.Add(Key); else DS.ExcludedCols.Add(Key); }
        public void Select() { }
    }

    public class Points : IEnumerable
    {
        private readonly Series s;
        internal Points(Series series) { s = series; }
        public int Count => s.PointKeys().Count;
        [IndexerName("Item")] public Point this[int Index] => s.PointAt(Index);
        public IEnumerator GetEnumerator() => Enumerable.Range(1, Count).Select(i => s.PointAt(i)).ToList().GetEnumerator();
    }

    public class Point
    {
        private readonly Series s; private readonly int i;
        internal Point(Series series, int index) { s = series; i = index; }
        public bool HasDataLabel { get => s.HasDataLabels; set { if (value) s.DataLabels(); } }
        public DataLabel DataLabel => (DataLabel)s.DataLabels(i);
        public XL.Interior Interior { get; } = new XL.Interior();
        public XL.Border Border { get; } = new XL.Border();
        public XL.ChartFillFormat Fill { get; } = new XL.ChartFillFormat();
        public object Explosion { get; set; } = 0;
        public object MarkerStyle { get; set; } = XlMarkerStyle.xlMarkerStyleAutomatic;
        public void ApplyDataLabels(object Type = null, object LegendKey = null, object AutoText = null, object HasLeaderLines = null) { s.DataLabels(); }
        public void Select() { }
    }

    public class DataLabels : IEnumerable
    {
        private readonly Series s;
        internal readonly Dictionary<int, DataLabel> Items = new Dictionary<int, DataLabel>();
        internal DataLabels(Series series) { s = series; }
        public int Count => s.PointKeys().Count;
        [IndexerName("Item")]
        public DataLabel this[int Index] { get { if (!Items.TryGetValue(Index, out var d)) Items[Index] = d = new DataLabel(s, Index); return d; } }
        public object Position { get; set; } = XlDataLabelPosition.xlLabelPositionBestFit;
        public object NumberFormat { get; set; } = "General";
        public object ShowValue { get; set; } = true;
        public object ShowPercentage { get; set; } = false;
        public object ShowCategoryName { get; set; } = false;
        public object ShowLegendKey { get; set; } = false;
        public object Type { get; set; } = XlDataLabelsType.xlDataLabelsShowValue;
        public object AutoScaleFont { get; set; } = true;
        public object AutoText { get; set; } = true;
        public object VerticalAlignment { get; set; } = -4108;
        public object HorizontalAlignment { get; set; } = -4108;
        public object ShowSeriesName { get; set; } = false;
        public object ShowBubbleSize { get; set; } = false;
        public Font Font { get; } = new Font();
        public XL.Border Border { get; } = new XL.Border();
        public XL.Interior Interior { get; } = new XL.Interior();
        public void Delete() { s.HasDataLabels = false; }
        public void Select() { }
        public IEnumerator GetEnumerator() => Enumerable.Range(1, Count).Select(i => this[i]).ToList().GetEnumerator();
    }

    public class DataLabel
    {
        private readonly Series s; private readonly int i;
        private string text;
        internal DataLabel(Series series, int index) { s = series; i = index; }
        internal bool HasOwnText => text != null;
        public string Text
        {
            get { if (text != null) return text; var v = s.ValueList; return i >= 1 && i <= v.Length ? Convert.ToString(v[i - 1], CultureInfo.CurrentCulture) : ""; }
            set => text = value;
        }
        public string Caption { get => Text; set => Text = value; }
        public object Position { get; set; } = XlDataLabelPosition.xlLabelPositionBestFit;
        public object NumberFormat { get; set; } = "General";
        public object NumberFormatLocal { get => NumberFormat; set => NumberFormat = value; }
        public object AutoText { get; set; } = true;
        public object AutoScaleFont { get; set; } = true;
        public object ShowValue { get; set; } = true;
        public object ShowLegendKey { get; set; } = false;
        public object Type { get; set; } = XlDataLabelsType.xlDataLabelsShowValue;
        public object Left { get; set; } = 0.0;
        public object Top { get; set; } = 0.0;
        public Font Font { get; } = new Font();
        public XL.Border Border { get; } = new XL.Border();
        public XL.Interior Interior { get; } = new XL.Interior();
        public void Delete() { }
        public void Select() { }
    }
}
