// Stand-in for the Office object model: Excel's chart objects (ChartObjects, ChartObject, Chart, Series,
// Axis, Legend, DataLabels ...; Microsoft.Office.Interop.Excel) as this project's reports (004) build
// them. A chart keeps its type, titles, legend, axes and series (names, categories and values, read
// from the sheet when they point at a range); nothing is drawn. A saved workbook lists its charts on a
// very hidden sheet "_charts", and Workbooks.Open puts them back.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text.RegularExpressions;
using ClosedXML.Excel;
using Microsoft.Office.Core;

namespace Microsoft.Office.Interop.Excel
{
    public class ChartObjects : IEnumerable
    {
        private readonly Worksheet ws;
        internal ChartObjects(Worksheet w) { ws = w; }
        public int Count => ws.ChartObjectList.Count;
        [IndexerName("Item")]
        public ChartObject this[object Index]
        {
            get
            {
                if (Index is string s) return ws.ChartObjectList.First(c => string.Equals(c.Name, s, StringComparison.OrdinalIgnoreCase));
                return ws.ChartObjectList[Convert.ToInt32(Index) - 1];
            }
        }
        /// <summary>A new embedded chart at Left/Top with Width/Height (points).</summary>
        public ChartObject Add(double Left, double Top, double Width, double Height)
        {
            var co = new ChartObject(ws) { Left = Left, Top = Top, Width = Width, Height = Height };
            co.Name = "Chart " + (ws.ChartObjectList.Count + 1);
            ws.ChartObjectList.Add(co);
            ws.Wb.ActiveChart = co.Chart;
            return co;
        }
        public void Delete() { ws.ChartObjectList.Clear(); }
        public IEnumerator GetEnumerator() => ws.ChartObjectList.ToList().GetEnumerator();
        public object RoundedCorners { set { foreach (var c in ws.ChartObjectList) c.RoundedCorners = value; } get => false; }
        public object Shadow { set { foreach (var c in ws.ChartObjectList) c.Shadow = value; } get => false; }
    }

    public class ChartObject
    {
        internal Worksheet SheetObj;
        internal ChartObject(Worksheet ws) { SheetObj = ws; Chart = new Chart(this); }
        public Chart Chart { get; }
        public string Name { get; set; }
        public double Left { get; set; }
        public double Top { get; set; }
        public double Width { get; set; }
        public double Height { get; set; }
        public object RoundedCorners { get; set; } = false;
        public object Shadow { get; set; } = false;
        public object Placement { get; set; } = 2;
        public object Visible { get; set; } = true;
        public Border Border { get; } = new Border();
        public Interior Interior { get; } = new Interior();
        public int Index => SheetObj.ChartObjectList.IndexOf(this) + 1;
        public object Parent => SheetObj;
        public object Select(object Replace = null) { SheetObj.Wb.ActiveChart = Chart; return true; }
        public object Activate() => Select();
        public object Delete() { SheetObj.ChartObjectList.Remove(this); return true; }

        internal ChartObject CloneTo(Worksheet ws)
        {
            var c = new ChartObject(ws) { Name = Name, Left = Left, Top = Top, Width = Width, Height = Height, RoundedCorners = RoundedCorners, Shadow = Shadow };
            c.Chart.CopyFrom(Chart, ws);
            return c;
        }
    }

    public class Chart
    {
        internal readonly ChartObject Owner;
        internal readonly List<Series> SeriesList = new List<Series>();
        private readonly Dictionary<int, Axis> axes = new Dictionary<int, Axis>();
        private Legend legend;
        private ChartTitle title;
        internal Chart(ChartObject owner) { Owner = owner; HasAxis = new HasAxisFlags(this); }

        public object ChartType { get; set; } = (int)XlChartType.xlColumnClustered;
        public string Name { get => Owner?.Name ?? ""; set { if (Owner != null) Owner.Name = value; } }
        public object Parent => Owner;
        public bool HasLegend { get; set; } = true;
        public bool HasTitle { get; set; }
        public bool HasDataTable { get; set; }
        public object WallsAndGridlines2D { get; set; } = false;
        public object AutoScaling { get; set; } = true;
        public object Elevation { get; set; } = 15;
        public object Perspective { get; set; } = 30;
        public object Rotation { get; set; } = 20;
        public object RightAngleAxes { get; set; } = false;
        public object HeightPercent { get; set; } = 100;
        public object DepthPercent { get; set; } = 100;
        public object GapDepth { get; set; } = 150;
        public object BarShape { get; set; } = (int)XlBarShape.xlBox;
        public object DisplayBlanksAs { get; set; } = (int)XlDisplayBlanksAs.xlNotPlotted;
        public object PlotBy { get; internal set; } = (int)XlRowCol.xlColumns;
        public object PlotVisibleOnly { get; set; } = true;
        public object ChartStyle { get; set; } = 2;
        public ChartArea ChartArea { get; } = new ChartArea();
        public PlotArea PlotArea { get; } = new PlotArea();
        public DataTable DataTable { get; } = new DataTable();
        public Walls Walls { get; } = new Walls();
        public Walls Floor { get; } = new Walls();
        public Walls BackWall { get; } = new Walls();
        public Walls SideWall { get; } = new Walls();
        public Legend Legend => legend ?? (legend = new Legend { Chart = this });
        public ChartTitle ChartTitle { get { HasTitle = true; return title ?? (title = new ChartTitle()); } }
        internal string TitleText => HasTitle && title != null ? title.Text : "";

        /// <summary>chart.HasAxis(type, group) = flag.</summary>
        public HasAxisFlags HasAxis { get; }

        /// <summary>Axes(type[, group]) or the Axes collection when no type is given.</summary>
        public object Axes(object Type = null, object AxisGroup = null)
        {
            var col = new Axes(this, X.Int(AxisGroup, 1));
            return X.Missing(Type) ? (object)col : col[Type];
        }
        internal Axis GetAxis(int type, int group)
        {
            int key = type * 10 + group;
            if (!axes.TryGetValue(key, out var a)) axes[key] = a = new Axis(type, group);
            return a;
        }
        internal IEnumerable<Axis> AllAxes => axes.Values;

        /// <summary>SeriesCollection() - the collection; SeriesCollection(i) - one series.</summary>
        public object SeriesCollection(object Index = null)
        {
            var col = new SeriesCollection(this);
            return X.Missing(Index) ? (object)col : col[Index];
        }

        /// <summary>One series per column (xlColumns) or row (xlRows) of Source; a text first column/row
        /// gives the categories, a text first row/column the series names.</summary>
        public void SetSourceData(object Source, object PlotBy = null)
        {
            SeriesList.Clear();
            var s = Source as Range ?? SourceFromText(Convert.ToString(Source));
            if (s.NRows == 1 && s.NCols == 1)
            {
                // A single cell: Excel takes the block of data around it.
                var u = s.Sheet.UsedRange;
                if (s.Sheet.Xl.Cell(s.R1, s.C1).IsEmpty()) { var ns = new Series(this) { SourceRange = s }; SeriesList.Add(ns); return; }
                s = new Range(s.Sheet, s.R1, s.C1, u.R2, u.C2);
            }
            int by = X.Missing(PlotBy) ? (s.NRows >= s.NCols ? (int)XlRowCol.xlColumns : (int)XlRowCol.xlRows) : Convert.ToInt32(PlotBy);
            this.PlotBy = by;
            var ws = s.Sheet.Xl;
            bool IsText(int r, int c) { var cell = ws.Cell(r, c); return !cell.IsEmpty() && cell.DataType == XLDataType.Text; }
            if (by == (int)XlRowCol.xlColumns)
            {
                bool catCol = s.NCols > 1 && Enumerable.Range(s.R1, s.NRows).Any(r => IsText(r, s.C1));
                bool nameRow = s.NRows > 1 && Enumerable.Range(catCol ? s.C1 + 1 : s.C1, s.NCols - (catCol ? 1 : 0)).Any(c => IsText(s.R1, c));
                int r0 = nameRow ? s.R1 + 1 : s.R1;
                for (int c = catCol ? s.C1 + 1 : s.C1; c <= s.C2; c++)
                {
                    var ser = new Series(this) { SourceRange = new Range(s.Sheet, r0, c, s.R2, c) };
                    if (catCol) ser.XRange = new Range(s.Sheet, r0, s.C1, s.R2, s.C1);
                    if (nameRow) ser.NameRange = new Range(s.Sheet, s.R1, c, s.R1, c);
                    SeriesList.Add(ser);
                }
            }
            else
            {
                bool catRow = s.NRows > 1 && Enumerable.Range(s.C1, s.NCols).Any(c => IsText(s.R1, c));
                bool nameCol = s.NCols > 1 && Enumerable.Range(catRow ? s.R1 + 1 : s.R1, s.NRows - (catRow ? 1 : 0)).Any(r => IsText(r, s.C1));
                int c0 = nameCol ? s.C1 + 1 : s.C1;
                for (int r = catRow ? s.R1 + 1 : s.R1; r <= s.R2; r++)
                {
                    var ser = new Series(this) { SourceRange = new Range(s.Sheet, r, c0, r, s.C2) };
                    if (catRow) ser.XRange = new Range(s.Sheet, s.R1, c0, s.R1, s.C2);
                    if (nameCol) ser.NameRange = new Range(s.Sheet, r, s.C1, r, s.C1);
                    SeriesList.Add(ser);
                }
            }
        }

        public void ApplyDataLabels(object Type = null, object LegendKey = null, object AutoText = null, object HasLeaderLines = null,
            object ShowSeriesName = null, object ShowCategoryName = null, object ShowValue = null, object ShowPercentage = null,
            object ShowBubbleSize = null, object Separator = null)
        {
            foreach (var s in SeriesList) s.ApplyDataLabels(Type, LegendKey, AutoText, HasLeaderLines);
        }

        /// <summary>"=Sheet1!$A$1:$B$2": the range on the named sheet of the chart's workbook (else the chart's sheet).</summary>
        private Range SourceFromText(string t)
        {
            t = (t ?? "").Trim().TrimStart('=');
            int bang = t.LastIndexOf('!');
            Worksheet ws = Owner?.SheetObj;
            if (bang >= 0)
            {
                string name = t.Substring(0, bang).Trim('\'');
                ws = Owner?.SheetObj.Wb.Sheets.List.FirstOrDefault(x => string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
                     ?? throw new System.Runtime.InteropServices.COMException("SetSourceData: no sheet " + name);
                t = t.Substring(bang + 1);
            }
            return ws.Range(t, null);
        }

        /// <summary>ChartGroups() - the collection; ChartGroups(i) - one group (a chart here has one).</summary>
        public object ChartGroups(object Index = null)
        {
            var g = new ChartGroups(this);
            return X.Missing(Index) ? (object)g : g[Index];
        }
        internal readonly ChartGroup Group = new ChartGroup();

        internal void CopyFrom(Chart o, Worksheet ws)
        {
            ChartType = o.ChartType; HasLegend = o.HasLegend; Legend.Position = o.Legend.Position;
            if (o.HasTitle) ChartTitle.Text = o.TitleText;
            foreach (var a in o.AllAxes) { var n = GetAxis(a.Type, a.Group); n.Present = a.Present; if (a.HasTitle) n.AxisTitle.Text = a.TitleText; }
            Range Move(Range r) => r == null ? null : new Range(r.Sheet == o.Owner?.SheetObj ? ws : r.Sheet, r.R1, r.C1, r.R2, r.C2);
            foreach (var s in o.SeriesList)
            {
                var n = new Series(this)
                {
                    SourceRange = Move(s.SourceRange), XRange = Move(s.XRange), NameRange = Move(s.NameRange),
                    ValuesLiteral = s.ValuesLiteral, XLiteral = s.XLiteral, BubbleLiteral = s.BubbleLiteral, Name = s.Name
                };
                n.CopyLabels(s);
                SeriesList.Add(n);
            }
        }

        public object Select(object Replace = null) => true;
        public object Activate() => true;
        public object Refresh() => true;
        public object Export(string Filename, object FilterName = null, object Interactive = null) => false;
        public object SetElement(object Element) => true;
        public object ClearToMatchStyle() => true;
    }

    public class HasAxisFlags
    {
        private readonly Chart c;
        internal HasAxisFlags(Chart chart) { c = chart; }
        [IndexerName("Item")]
        public object this[object Index1, object Index2 = null]
        {
            get => c.GetAxis(Convert.ToInt32(Index1), X.Int(Index2, 1)).Present;
            set => c.GetAxis(Convert.ToInt32(Index1), X.Int(Index2, 1)).Present = Convert.ToBoolean(value);
        }
    }

    public class Axes : IEnumerable
    {
        private readonly Chart c; private readonly int group;
        internal Axes(Chart chart, int g) { c = chart; group = g; }
        [IndexerName("Item")]
        public Axis this[object Type, object AxisGroup = null] => c.GetAxis(Convert.ToInt32(Type), X.Int(AxisGroup, group));
        public int Count => 2;
        public IEnumerator GetEnumerator() => new[] { this[1], this[2] }.GetEnumerator();
    }

    public class Axis
    {
        internal readonly int Type, Group;
        internal Axis(int type, int group) { Type = type; Group = group; }
        internal bool Present = true;
        private AxisTitle title;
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
        public object MinorUnitIsAuto { get; set; } = true;
        public object TickLabelPosition { get; set; } = (int)XlTickLabelPosition.xlTickLabelPositionNextToAxis;
        public object MajorTickMark { get; set; } = (int)XlTickMark.xlTickMarkOutside;
        public object MinorTickMark { get; set; } = (int)XlTickMark.xlTickMarkNone;
        public object HasMajorGridlines { get; set; } = false;
        public object HasMinorGridlines { get; set; } = false;
        public object CategoryType { get; set; } = (int)XlCategoryType.xlAutomaticScale;
        public object ScaleType { get; set; } = (int)XlScaleType.xlScaleLinear;
        public object Crosses { get; set; } = (int)XlAxisCrosses.xlAxisCrossesAutomatic;
        public object CrossesAt { get; set; } = 0.0;
        public object ReversePlotOrder { get; set; } = false;
        public object DisplayUnit { get; set; } = 0;
        public object HasDisplayUnitLabel { get; set; } = false;
        public object TickLabelSpacing { get; set; } = 1;
        public object TickMarkSpacing { get; set; } = 1;
        public Border Border { get; } = new Border();
        public TickLabels TickLabels { get; } = new TickLabels();
        public Gridlines MajorGridlines { get; } = new Gridlines();
        public Gridlines MinorGridlines { get; } = new Gridlines();
        public object AxisGroup => Group;
        public object Select() => true;
        public object Delete() { Present = false; return true; }
    }

    public class TickLabels
    {
        public Font Font { get; } = new Font();
        public object NumberFormat { get; set; } = "General";
        public object Orientation { get; set; } = (int)XlOrientation.xlHorizontal;
        public object Offset { get; set; } = 100;
        public object AutoScaleFont { get; set; } = true;
    }
    public class Gridlines { public Border Border { get; } = new Border(); public object Delete() => true; }

    public class TitleBase
    {
        private string text = "";
        private Characters chars;
        public string Text { get => text; set => text = value ?? ""; }
        public string Caption { get => text; set => text = value ?? ""; }
        public Characters Characters(object Start = null, object Length = null) => chars ?? (chars = new Characters(() => text, v => text = v ?? ""));
        public Font Font { get; } = new Font();
        public object Orientation { get; set; } = (int)XlOrientation.xlHorizontal;
        public object Left { get; set; } = 0.0;
        public object Top { get; set; } = 0.0;
        public object AutoScaleFont { get; set; } = true;
        public Border Border { get; } = new Border();
        public Interior Interior { get; } = new Interior();
        public ChartFillFormat Fill { get; } = new ChartFillFormat();
        public object HorizontalAlignment { get; set; } = (int)Constants.xlCenter;
        public object VerticalAlignment { get; set; } = (int)Constants.xlCenter;
        public object Shadow { get; set; } = false;
        public object Select() => true;
        public object Delete() { text = ""; return true; }
    }
    public class ChartTitle : TitleBase { }
    public class AxisTitle : TitleBase { }

    public class ChartGroups : IEnumerable
    {
        private readonly Chart c;
        internal ChartGroups(Chart chart) { c = chart; }
        public int Count => 1;
        [IndexerName("Item")] public ChartGroup this[object Index] => c.Group;
        public IEnumerator GetEnumerator() => new[] { c.Group }.GetEnumerator();
    }

    public class ChartGroup
    {
        public object GapWidth { get; set; } = 150;
        public object Overlap { get; set; } = 0;
        public object VaryByCategories { get; set; } = false;
        public object HasSeriesLines { get; set; } = false;
        public object HasDropLines { get; set; } = false;
        public object DoughnutHoleSize { get; set; } = 50;
        public object FirstSliceAngle { get; set; } = 0;
        public object BubbleScale { get; set; } = 100;
    }

    /// <summary>Drawing objects of a sheet (the charts are the only ones kept).</summary>
    public class DrawingObjects : ChartObjects { internal DrawingObjects(Worksheet w) : base(w) { } }

    public class Legend
    {
        internal Chart Chart;
        private readonly List<LegendEntry> entries = new List<LegendEntry>();
        /// <summary>One entry per point when one series is coloured by category (or a pie), else one per series.</summary>
        public object LegendEntries(object Index = null)
        {
            var s = Chart?.SeriesList ?? new List<Series>();
            int type = Convert.ToInt32(Chart?.ChartType ?? 0);
            bool byPoint = s.Count == 1 && (X.Bool(Chart.Group.VaryByCategories, false) || type == (int)XlChartType.xlPie || type == (int)XlChartType.xl3DPie
                || type == (int)XlChartType.xl3DPieExploded || type == (int)XlChartType.xlPieExploded || type == (int)XlChartType.xlDoughnut);
            int n = byPoint ? s[0].Count : s.Count;
            while (entries.Count < n) entries.Add(new LegendEntry());
            var list = entries.Take(n).ToList();
            return X.Missing(Index) ? (object)new LegendEntries(list) : list[Convert.ToInt32(Index) - 1];
        }
        public object Position { get; set; } = (int)XlLegendPosition.xlLegendPositionRight;
        public Font Font { get; } = new Font();
        public Border Border { get; } = new Border();
        public Interior Interior { get; } = new Interior();
        public ChartFillFormat Fill { get; } = new ChartFillFormat();
        public object IncludeInLayout { get; set; } = true;
        public object Left { get; set; } = 0.0;
        public object Top { get; set; } = 0.0;
        public object Width { get; set; } = 0.0;
        public object Height { get; set; } = 0.0;
        public object Shadow { get; set; } = false;
        public object AutoScaleFont { get; set; } = true;
        public object Select() => true;
        public object Delete() => true;
    }

    public class LegendEntries : IEnumerable
    {
        private readonly List<LegendEntry> list;
        internal LegendEntries(List<LegendEntry> l) { list = l; }
        public int Count => list.Count;
        [IndexerName("Item")] public LegendEntry this[object Index] => list[Convert.ToInt32(Index) - 1];
        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class LegendEntry
    {
        public Font Font { get; } = new Font();
        public LegendKey LegendKey { get; } = new LegendKey();
        public object Select() => true;
        public object Delete() => true;
    }

    public class LegendKey
    {
        public ChartFillFormat Fill { get; } = new ChartFillFormat();
        public Border Border { get; } = new Border();
        public Interior Interior { get; } = new Interior();
    }

    public class ChartArea
    {
        public ChartFillFormat Fill { get; } = new ChartFillFormat();
        public Border Border { get; } = new Border();
        public Interior Interior { get; } = new Interior();
        public Font Font { get; } = new Font();
        public object AutoScaleFont { get; set; } = true;
        public object Shadow { get; set; } = false;
        public object Left { get; set; } = 0.0;
        public object Top { get; set; } = 0.0;
        public object Width { get; set; } = 0.0;
        public object Height { get; set; } = 0.0;
        public object Select() => true;
        public object Clear() => true;
        public object ClearFormats() => true;
    }

    public class PlotArea
    {
        public ChartFillFormat Fill { get; } = new ChartFillFormat();
        public Border Border { get; } = new Border();
        public Interior Interior { get; } = new Interior();
        public object Left { get; set; } = 0.0;
        public object Top { get; set; } = 0.0;
        public object Width { get; set; } = 0.0;
        public object Height { get; set; } = 0.0;
        public object InsideLeft { get; set; } = 0.0;
        public object InsideTop { get; set; } = 0.0;
        public object InsideWidth { get; set; } = 0.0;
        public object InsideHeight { get; set; } = 0.0;
        public object Select() => true;
        public object ClearFormats() => true;
    }

    public class Walls
    {
        public ChartFillFormat Fill { get; } = new ChartFillFormat();
        public Border Border { get; } = new Border();
        public Interior Interior { get; } = new Interior();
        public object ClearFormats() => true;
    }

    public class DataTable
    {
        public object AutoScaleFont { get; set; } = true;
        public Font Font { get; } = new Font();
        public Border Border { get; } = new Border();
        public object ShowLegendKey { get; set; } = false;
        public object HasBorderHorizontal { get; set; } = true;
        public object HasBorderVertical { get; set; } = true;
        public object HasBorderOutline { get; set; } = true;
    }

    /// <summary>Chart fill: the colours and gradient chosen are kept, nothing is painted.</summary>
    public class ChartFillFormat
    {
        public object Visible { get; set; } = MsoTriState.msoTrue;
        public ChartColorFormat ForeColor { get; } = new ChartColorFormat();
        public ChartColorFormat BackColor { get; } = new ChartColorFormat();
        public object GradientStyle { get; private set; }
        public object GradientVariant { get; private set; }
        public object PresetTexture { get; private set; }
        public object Type { get; set; } = 1;
        public void TwoColorGradient(MsoGradientStyle Style, int Variant) { GradientStyle = Style; GradientVariant = Variant; Type = 3; }
        public void OneColorGradient(MsoGradientStyle Style, int Variant, float Degree) { GradientStyle = Style; GradientVariant = Variant; Type = 3; }
        public void PresetTextured(MsoPresetTexture PresetTexture) { this.PresetTexture = PresetTexture; Type = 4; }
        public void Solid() { Type = 1; }
    }

    public class ChartColorFormat
    {
        public object SchemeColor { get; set; } = 0;
        public object RGB { get; set; } = 0;
        public object Type { get; set; } = 1;
    }

    public class SeriesCollection : IEnumerable
    {
        private readonly Chart c;
        internal SeriesCollection(Chart chart) { c = chart; }
        public int Count => c.SeriesList.Count;
        [IndexerName("Item")]
        public Series this[object Index]
        {
            get
            {
                if (Index is string s) return c.SeriesList.First(x => x.Name == s);
                return c.SeriesList[Convert.ToInt32(Index) - 1];
            }
        }
        public Series NewSeries()
        {
            var s = new Series(c);
            c.SeriesList.Add(s);
            return s;
        }
        public Series Add(object Source, object Rowcol = null, object SeriesLabels = null, object CategoryLabels = null, object Replace = null)
        {
            var s = new Series(c) { SourceRange = Source as Range };
            c.SeriesList.Add(s);
            return s;
        }
        public IEnumerator GetEnumerator() => c.SeriesList.ToList().GetEnumerator();
    }

    /// <summary>A chart series: values and categories are a sheet range (read when asked) or a literal list.</summary>
    public class Series
    {
        internal readonly Chart Chart;
        internal Range SourceRange, XRange, NameRange;
        internal object[] ValuesLiteral, XLiteral, BubbleLiteral;
        private string name;
        private DataLabels labels;
        internal Series(Chart c) { Chart = c; }

        public string Name
        {
            get
            {
                if (name != null) return name;
                if (NameRange != null) return Convert.ToString(Range.ToObject(NameRange.TopLeft));
                return "Series" + (Chart.SeriesList.IndexOf(this) + 1);
            }
            set => name = value;
        }

        /// <summary>Values as a 1-based array; set from a Range, an array or "={1,2}" / "=Sheet!R1C1:R2C2".</summary>
        public object Values
        {
            get => OneBased(Read(SourceRange, ValuesLiteral));
            set => Assign(value, out SourceRange, out ValuesLiteral);
        }
        public object XValues
        {
            get => OneBased(Read(XRange, XLiteral) ?? Enumerable.Range(1, Count).Select(i => (object)(double)i).ToArray());
            set => Assign(value, out XRange, out XLiteral);
        }
        public object BubbleSizes
        {
            get => OneBased(BubbleLiteral ?? new object[0]);
            set { Assign(value, out var r, out BubbleLiteral); if (r != null) BubbleLiteral = Read(r, null); }
        }
        internal int Count => (Read(SourceRange, ValuesLiteral) ?? new object[0]).Length;
        internal object[] ValueList => Read(SourceRange, ValuesLiteral) ?? new object[0];
        internal object[] CategoryList => Read(XRange, XLiteral) ?? new object[0];

        private static object OneBased(object[] a)
        {
            if (a == null) return null;
            var arr = Array.CreateInstance(typeof(object), new[] { a.Length }, new[] { 1 });
            for (int i = 0; i < a.Length; i++) arr.SetValue(a[i], i + 1);
            return arr;
        }

        private static object[] Read(Range r, object[] literal)
        {
            if (r != null)
            {
                var list = new List<object>();
                for (int i = r.R1; i <= r.R2; i++) for (int j = r.C1; j <= r.C2; j++) list.Add(Range.ToObject(r.Sheet.Xl.Cell(i, j)));
                return list.ToArray();
            }
            return literal;
        }

        private void Assign(object value, out Range range, out object[] literal)
        {
            range = null; literal = null;
            if (value is Range r) { range = r; return; }
            if (value is Array a) { literal = a.Cast<object>().ToArray(); return; }
            string s = Convert.ToString(value)?.Trim() ?? "";
            if (s.StartsWith("=")) s = s.Substring(1).Trim();
            if (s.StartsWith("{") && s.EndsWith("}"))
            {
                literal = s.Substring(1, s.Length - 2).Split(new[] { ',', ';' }, StringSplitOptions.RemoveEmptyEntries)
                    .Select(t => t.Trim().Trim('"'))
                    .Select(t => double.TryParse(t, NumberStyles.Float, CultureInfo.InvariantCulture, out double d) ? (object)d : t).ToArray();
                return;
            }
            // ='Sheet name'!R8C1:R14C5 or Sheet!$A$1:$A$5
            var m = Regex.Match(s, @"^(?:'?(?<sheet>[^'!]+)'?!)?(?<ref>.+)$");
            var wb = Chart.Owner?.SheetObj.Wb;
            Worksheet ws = Chart.Owner?.SheetObj;
            if (m.Groups["sheet"].Success && wb != null) ws = wb.Sheets.List.FirstOrDefault(x => x.Name == m.Groups["sheet"].Value) ?? ws;
            string rf = m.Groups["ref"].Value;
            var rc = Regex.Match(rf, @"^R(\d+)C(\d+)(?::R(\d+)C(\d+))?$", RegexOptions.IgnoreCase);
            if (rc.Success && ws != null)
            {
                int r1 = int.Parse(rc.Groups[1].Value), c1 = int.Parse(rc.Groups[2].Value);
                int r2 = rc.Groups[3].Success ? int.Parse(rc.Groups[3].Value) : r1, c2 = rc.Groups[4].Success ? int.Parse(rc.Groups[4].Value) : c1;
                range = new Range(ws, r1, c1, r2, c2);
                return;
            }
            if (ws != null) { try { range = ws.Range(rf, null); return; } catch { } }
            literal = new object[] { value };
        }

        public object ChartType { get => chartType ?? Chart.ChartType; set => chartType = value; }
        private object chartType;
        public object AxisGroup { get; set; } = (int)XlAxisGroup.xlPrimary;
        public bool HasDataLabels { get; set; }
        public object HasLeaderLines { get; set; } = false;
        public object Smooth { get; set; } = false;
        public object MarkerStyle { get; set; } = (int)XlMarkerStyle.xlMarkerStyleAutomatic;
        public object MarkerSize { get; set; } = 5;
        public object MarkerForegroundColorIndex { get; set; } = (int)XlColorIndex.xlColorIndexAutomatic;
        public object MarkerBackgroundColorIndex { get; set; } = (int)XlColorIndex.xlColorIndexAutomatic;
        public object MarkerForegroundColor { get; set; } = 0;
        public object MarkerBackgroundColor { get; set; } = 0;
        public object BarShape { get; set; } = (int)XlBarShape.xlBox;
        public object Explosion { get; set; } = 0;
        public object PlotOrder { get => Chart.SeriesList.IndexOf(this) + 1; set { } }
        public object Shadow { get; set; } = false;
        public Border Border { get; } = new Border();
        public Interior Interior { get; } = new Interior();
        public ChartFillFormat Fill { get; } = new ChartFillFormat();
        public string Formula => "=SERIES(" + Name + ")";

        /// <summary>DataLabels() - all labels of the series; DataLabels(i) - one label.</summary>
        public object DataLabels(object Index = null)
        {
            HasDataLabels = true;
            if (labels == null) labels = new DataLabels(this);
            return X.Missing(Index) ? (object)labels : labels[Index];
        }
        internal DataLabels LabelsIfAny => HasDataLabels ? labels : null;
        /// <summary>A sheet copy keeps the series' data labels: their settings and each label's own text.</summary>
        internal void CopyLabels(Series o) { HasDataLabels = o.HasDataLabels; labels = o.labels?.CopyFor(this); }

        public object Points(object Index = null)
        {
            var p = new Points(this);
            return X.Missing(Index) ? (object)p : p[Index];
        }

        public void ApplyDataLabels(object Type = null, object LegendKey = null, object AutoText = null, object HasLeaderLines = null,
            object ShowSeriesName = null, object ShowCategoryName = null, object ShowValue = null, object ShowPercentage = null,
            object ShowBubbleSize = null, object Separator = null)
        {
            int t = X.Int(Type, (int)XlDataLabelsType.xlDataLabelsShowValue);
            HasDataLabels = t != (int)XlDataLabelsType.xlDataLabelsShowNone;
            if (HasDataLabels) { var l = (DataLabels)DataLabels(); l.Type = t; l.ShowLegendKey = X.Bool(LegendKey, false); }
        }
        public object Select() => true;
        public object Delete() { Chart.SeriesList.Remove(this); return true; }
        public object Trendlines(object Index = null) => null;
    }

    public class DataLabels : IEnumerable
    {
        private Series s;
        internal Dictionary<int, DataLabel> Items = new Dictionary<int, DataLabel>();
        internal DataLabels CopyFor(Series n)
        {
            var c = (DataLabels)MemberwiseClone(); c.s = n;
            c.Items = Items.ToDictionary(kv => kv.Key, kv => kv.Value.CopyFor(n));
            return c;
        }
        internal DataLabels(Series series) { s = series; }
        public int Count => s.Count;
        [IndexerName("Item")]
        public DataLabel this[object Index]
        {
            get
            {
                int i = Convert.ToInt32(Index);
                if (!Items.TryGetValue(i, out var d)) Items[i] = d = new DataLabel(s, i);
                return d;
            }
        }
        public object Type { get; set; } = (int)XlDataLabelsType.xlDataLabelsShowValue;
        public object ShowLegendKey { get; set; } = false;
        public object ShowValue { get; set; } = true;
        public object ShowPercentage { get; set; } = false;
        public object ShowCategoryName { get; set; } = false;
        public object ShowSeriesName { get; set; } = false;
        public object ShowBubbleSize { get; set; } = false;
        public object Position { get; set; } = (int)XlDataLabelPosition.xlLabelPositionBestFit;
        public object NumberFormat { get; set; } = "General";
        public object Orientation { get; set; } = (int)XlOrientation.xlHorizontal;
        public object AutoText { get; set; } = true;
        public object AutoScaleFont { get; set; } = true;
        public Font Font { get; } = new Font();
        public Border Border { get; } = new Border();
        public Interior Interior { get; } = new Interior();
        public ChartFillFormat Fill { get; } = new ChartFillFormat();
        public object Select() => true;
        public object Delete() { s.HasDataLabels = false; return true; }
        public IEnumerator GetEnumerator() => Enumerable.Range(1, Count).Select(i => this[i]).ToList().GetEnumerator();
    }

    public class DataLabel
    {
        private Series s; private readonly int index;
        internal DataLabel CopyFor(Series n) { var c = (DataLabel)MemberwiseClone(); c.s = n; return c; }
        private string text;
        internal DataLabel(Series series, int i) { s = series; index = i; }
        internal bool HasOwnText => text != null;
        /// <summary>The label's text: what was set, else the point's value.</summary>
        public string Text
        {
            get
            {
                if (text != null) return text;
                var v = s.ValueList;
                return index >= 1 && index <= v.Length ? Convert.ToString(v[index - 1], CultureInfo.CurrentCulture) : "";
            }
            set => text = value;
        }
        public string Caption { get => Text; set => Text = value; }
        public Characters Characters(object Start = null, object Length = null) => new Characters(() => Text, v => text = v);
        public object Type { get; set; } = (int)XlDataLabelsType.xlDataLabelsShowValue;
        public object ShowLegendKey { get; set; } = false;
        public object ShowValue { get; set; } = true;
        public object ShowPercentage { get; set; } = false;
        public object ShowCategoryName { get; set; } = false;
        public object Position { get; set; } = (int)XlDataLabelPosition.xlLabelPositionBestFit;
        public object NumberFormat { get; set; } = "General";
        public object NumberFormatLocal { get => NumberFormat; set => NumberFormat = value; }
        public object Orientation { get; set; } = (int)XlOrientation.xlHorizontal;
        public object AutoText { get; set; } = true;
        public object AutoScaleFont { get; set; } = true;
        public object Left { get; set; } = 0.0;
        public object Top { get; set; } = 0.0;
        public Font Font { get; } = new Font();
        public Border Border { get; } = new Border();
        public Interior Interior { get; } = new Interior();
        public object Select() => true;
        public object Delete() => true;
    }

    public class Points : IEnumerable
    {
        private readonly Series s;
        internal Points(Series series) { s = series; }
        public int Count => s.Count;
        [IndexerName("Item")]
        public Point this[object Index] => new Point(s, Convert.ToInt32(Index));
        public IEnumerator GetEnumerator() => Enumerable.Range(1, Count).Select(i => this[i]).ToList().GetEnumerator();
    }

    public class Point
    {
        private readonly Series s; private readonly int index;
        internal Point(Series series, int i) { s = series; index = i; }
        public bool HasDataLabel { get => s.HasDataLabels; set { if (value) s.DataLabels(); } }
        public DataLabel DataLabel => (DataLabel)s.DataLabels(index);
        public Interior Interior { get; } = new Interior();
        public Border Border { get; } = new Border();
        public ChartFillFormat Fill { get; } = new ChartFillFormat();
        public object MarkerStyle { get; set; } = (int)XlMarkerStyle.xlMarkerStyleAutomatic;
        public object MarkerSize { get; set; } = 5;
        public object Explosion { get; set; } = 0;
        public object ApplyDataLabels(object Type = null, object LegendKey = null, object AutoText = null, object HasLeaderLines = null) { s.DataLabels(); return true; }
        public object Select() => true;
    }

    /// <summary>Writes/reads the "_charts" sheet that lists the charts of a saved workbook.</summary>
    internal static class ExcelChartStore
    {
        internal const string SheetName = "_charts";
        private static readonly string[] Head = { "Sheet", "Chart", "Left", "Top", "Width", "Height", "ChartType", "Title", "HasLegend", "LegendPosition", "CategoryAxisTitle", "ValueAxisTitle", "Series", "SeriesSource", "Categories", "Values", "DataLabels" };

        private static string Join(object[] a) => string.Join("\t", a.Select(o => Convert.ToString(o, CultureInfo.InvariantCulture)));

        internal static void Write(IXLWorksheet ws, List<Tuple<string, ChartObject>> charts)
        {
            for (int i = 0; i < Head.Length; i++) ws.Cell(1, i + 1).SetValue(Head[i]);
            int row = 2;
            foreach (var t in charts)
            {
                var co = t.Item2; var ch = co.Chart;
                var series = ch.SeriesList.Count == 0 ? new List<Series> { null } : ch.SeriesList;
                foreach (var s in series)
                {
                    ws.Cell(row, 1).SetValue(t.Item1);
                    ws.Cell(row, 2).SetValue(co.Name);
                    ws.Cell(row, 3).SetValue(co.Left); ws.Cell(row, 4).SetValue(co.Top);
                    ws.Cell(row, 5).SetValue(co.Width); ws.Cell(row, 6).SetValue(co.Height);
                    ws.Cell(row, 7).SetValue(Convert.ToInt32(ch.ChartType));
                    ws.Cell(row, 8).SetValue(ch.TitleText);
                    ws.Cell(row, 9).SetValue(ch.HasLegend);
                    ws.Cell(row, 10).SetValue(Convert.ToInt32(ch.Legend.Position));
                    ws.Cell(row, 11).SetValue(ch.GetAxis(1, 1).TitleText);
                    ws.Cell(row, 12).SetValue(ch.GetAxis(2, 1).TitleText);
                    if (s != null)
                    {
                        ws.Cell(row, 13).SetValue(s.Name);
                        ws.Cell(row, 14).SetValue(s.SourceRange == null ? "" : "'" + s.SourceRange.Sheet.Name + "'!" + s.SourceRange.Address(false, false));
                        ws.Cell(row, 15).SetValue(Join(s.CategoryList));
                        ws.Cell(row, 16).SetValue(Join(s.ValueList));
                        var l = s.LabelsIfAny;
                        ws.Cell(row, 17).SetValue(l == null ? "" : string.Join("\t", Enumerable.Range(1, s.Count).Select(i => l.Items.TryGetValue(i, out var d) && d.HasOwnText ? d.Text : l[i].Text)));
                    }
                    row++;
                }
            }
        }

        internal static List<Tuple<string, ChartObject>> Read(IXLWorksheet ws)
        {
            var res = new List<Tuple<string, ChartObject>>();
            ChartObject cur = null; string curKey = null;
            var last = ws.LastRowUsed();
            if (last == null) return res;
            for (int r = 2; r <= last.RowNumber(); r++)
            {
                string sheet = ws.Cell(r, 1).GetString(), name = ws.Cell(r, 2).GetString();
                if (cur == null || curKey != sheet + "\n" + name)
                {
                    cur = new ChartObject(null)
                    {
                        Name = name, Left = ws.Cell(r, 3).GetDouble(), Top = ws.Cell(r, 4).GetDouble(),
                        Width = ws.Cell(r, 5).GetDouble(), Height = ws.Cell(r, 6).GetDouble()
                    };
                    var ch = cur.Chart;
                    ch.ChartType = (int)ws.Cell(r, 7).GetDouble();
                    string title = ws.Cell(r, 8).GetString();
                    if (title.Length > 0) ch.ChartTitle.Text = title;
                    ch.HasLegend = ws.Cell(r, 9).GetBoolean();
                    ch.Legend.Position = (int)ws.Cell(r, 10).GetDouble();
                    string ct = ws.Cell(r, 11).GetString(), vt = ws.Cell(r, 12).GetString();
                    if (ct.Length > 0) ch.GetAxis(1, 1).AxisTitle.Text = ct;
                    if (vt.Length > 0) ch.GetAxis(2, 1).AxisTitle.Text = vt;
                    res.Add(Tuple.Create(sheet, cur));
                    curKey = sheet + "\n" + name;
                }
                if (ws.Cell(r, 13).IsEmpty() && ws.Cell(r, 16).IsEmpty()) continue;
                var s = new Series(cur.Chart) { Name = ws.Cell(r, 13).GetString() };
                object Parse(string t) => double.TryParse(t, NumberStyles.Float, CultureInfo.InvariantCulture, out double d) ? (object)d : t;
                string cats = ws.Cell(r, 15).GetString(), vals = ws.Cell(r, 16).GetString();
                s.XLiteral = cats.Length == 0 ? null : cats.Split('\t').Select(Parse).ToArray();
                s.ValuesLiteral = vals.Split('\t').Select(Parse).ToArray();
                string labels = ws.Cell(r, 17).GetString();
                if (labels.Length > 0)
                {
                    var l = (DataLabels)s.DataLabels();
                    var parts = labels.Split('\t');
                    for (int i = 0; i < parts.Length; i++) l[i + 1].Text = parts[i];
                }
                cur.Chart.SeriesList.Add(s);
            }
            return res;
        }
    }
}
