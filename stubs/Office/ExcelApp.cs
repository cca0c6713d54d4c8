// Stand-in for the Office object model: Excel's Application, Workbooks, Workbook, Sheets and Worksheet
// (Microsoft.Office.Interop.Excel), as this project's reports (004) and participant-list import (007)
// call them. Cells, formats and merges are kept in ClosedXML workbooks; SaveAs writes .xlsx content
// (or CSV for xlCSV / a .csv name), Workbooks.Open reads such files and .csv. A workbook shown with
// Visible = True and never saved is written to the folder named by OFFICE_STUB_OUT.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Text;
using ClosedXML.Excel;
using Microsoft.Office.Core;
using XRange = Microsoft.Office.Interop.Excel.Range;

namespace Microsoft.Office.Interop.Excel
{
    internal static class X
    {
        public static bool Missing(object o) => o == null || o is System.Reflection.Missing || o is DBNull;
        public static int Int(object o, int def) => Missing(o) ? def : Convert.ToInt32(o);
        public static bool Bool(object o, bool def) => Missing(o) ? def : Convert.ToBoolean(o);
        public static string Str(object o, string def) => Missing(o) ? def : Convert.ToString(o);

        /// <summary>Folder for workbooks/documents that are shown but never saved (OFFICE_STUB_OUT, else the temp folder).</summary>
        public static string OutFolder()
        {
            string d = Environment.GetEnvironmentVariable("OFFICE_STUB_OUT");
            if (string.IsNullOrEmpty(d)) d = Path.Combine(Path.GetTempPath(), "office-stub-out");
            Directory.CreateDirectory(d);
            return d;
        }

        public static string UniqueFile(string folder, string name, string ext)
        {
            foreach (char c in Path.GetInvalidFileNameChars()) name = name.Replace(c, '_');
            string p = Path.Combine(folder, name + ext);
            for (int i = 2; File.Exists(p); i++) p = Path.Combine(folder, name + " (" + i + ")" + ext);
            return p;
        }

        /// <summary>Windows-style paths of the code (backslashes) made usable here.</summary>
        public static string FixPath(string p) => p == null ? null : (Path.DirectorySeparatorChar == '\\' ? p : p.Replace('\\', '/'));

        public static string ClipboardText()
        {
            try
            {
                var d = System.Windows.Forms.Clipboard.GetDataObject();
                if (d != null)
                {
                    object t = d.GetData(System.Windows.Forms.DataFormats.UnicodeText, true) ?? d.GetData("System.String", true);
                    if (t != null) return t.ToString();
                }
            }
            catch { }
            return Application.InternalClipboard ?? "";
        }

        public static void SetClipboardText(string s)
        {
            Application.InternalClipboard = s;
            try { System.Windows.Forms.Clipboard.SetDataObject(s, true); } catch { }
        }
    }

    /// <summary>Excel.Application.</summary>
    public class _Application
    {
        internal static string InternalClipboard;
        internal static readonly List<_Application> Visibles = new List<_Application>();
        static _Application()
        {
            AppDomain.CurrentDomain.ProcessExit += (s, e) => { foreach (var a in Visibles.ToArray()) a.WriteShownWorkbooks(); };
        }

        private bool _visible;
        internal int BookCounter;

        public _Application() { Workbooks = new Workbooks(this); }

        public Workbooks Workbooks { get; }
        public Workbook ActiveWorkbook { get; internal set; }
        public object ActiveSheet => ActiveWorkbook?.ActiveSheet;
        public Window ActiveWindow => ActiveWorkbook?.Window;
        public Sheets Worksheets => ActiveWorkbook?.Worksheets;
        public Sheets Sheets => ActiveWorkbook?.Sheets;
        public object Selection => ActiveWorkbook?.ActiveSheetObj?.SelectionRange;
        public Range ActiveCell => ActiveWorkbook?.ActiveSheetObj?.SelectionRange?.Cells[1, 1] as Range;
        public Range Cells => ActiveWorkbook?.ActiveSheetObj?.Cells;
        public Range Range(object Cell1, object Cell2 = null) => ActiveWorkbook?.ActiveSheetObj?.Range(Cell1, Cell2);
        public Range get_Range(object Cell1, object Cell2 = null) => Range(Cell1, Cell2);
        public string Version => "14.0";
        public int Hwnd => 0;
        public string Name => "Microsoft Excel";
        public LanguageSettings LanguageSettings { get; } = new LanguageSettings();
        public bool DisplayAlerts { get; set; } = true;
        public bool ScreenUpdating { get; set; } = true;
        public bool Interactive { get; set; } = true;
        public bool UserControl { get; set; }
        public bool EnableEvents { get; set; } = true;
        public string Caption { get; set; } = "Microsoft Excel";
        public int SheetsInNewWorkbook { get; set; } = 3;
        public XlCalculation Calculation { get; set; } = XlCalculation.xlCalculationAutomatic;
        public XlWindowState WindowState { get; set; } = XlWindowState.xlNormal;
        public object CutCopyMode { get; set; } = false;
        public ErrorCheckingOptions ErrorCheckingOptions { get; } = new ErrorCheckingOptions();
        public _Application Application => this;
        public object Parent => this;

        /// <summary>Showing Excel: every workbook not saved yet is written to OFFICE_STUB_OUT (again when the process ends).</summary>
        public bool Visible
        {
            get => _visible;
            set
            {
                _visible = value;
                if (value)
                {
                    if (!Visibles.Contains(this)) Visibles.Add(this);
                    WriteShownWorkbooks();
                }
            }
        }

        internal void WriteShownWorkbooks()
        {
            foreach (Workbook wb in Workbooks.List.ToArray())
            {
                if (wb.FullNameSet) continue;
                try
                {
                    if (wb.ShownFile == null) wb.ShownFile = X.UniqueFile(X.OutFolder(), wb.Name, ".xlsx");
                    wb.WriteTo(wb.ShownFile, XlFileFormat.xlOpenXMLWorkbook);
                }
                catch (Exception ex) { Console.Error.WriteLine("Office stand-in: could not write shown workbook: " + ex.Message); }
            }
        }

        public void Quit()
        {
            if (_visible) WriteShownWorkbooks();
            Visibles.Remove(this);
            Workbooks.List.Clear();
            ActiveWorkbook = null;
        }

        public void Calculate() { }
        public object Run(object Macro, params object[] args) => null;
    }

    public class Application : _Application { }
    public class ApplicationClass : Application { }

    public class ErrorCheckingOptions
    {
        public bool NumberAsText { get; set; } = true;
        public bool BackgroundChecking { get; set; } = true;
        public bool TextDate { get; set; } = true;
    }

    public class Window
    {
        private readonly Workbook wb;
        internal Window(Workbook w) { wb = w; }
        public bool DisplayGridlines
        {
            get => wb.ActiveSheetObj?.Xl.ShowGridLines ?? true;
            set { if (wb.ActiveSheetObj != null) wb.ActiveSheetObj.Xl.ShowGridLines = value; }
        }
        public bool DisplayHeadings { get; set; } = true;
        public bool DisplayZeros { get; set; } = true;
        public object Zoom { get; set; } = 100;
        public bool FreezePanes { get; set; }
        public int SplitRow { get; set; }
        public int SplitColumn { get; set; }
        public int ScrollRow { get; set; } = 1;
        public int ScrollColumn { get; set; } = 1;
        public bool Visible { get; set; } = true;
        public string Caption { get => wb.Name; set { } }
        public XlWindowState WindowState { get; set; } = XlWindowState.xlNormal;
        public Sheets SelectedSheets => new Sheets(wb, wb.Sheets.List.Where(s => s.Xl.TabSelected || s == wb.ActiveSheetObj).ToList());
        public object ActiveSheet => wb.ActiveSheet;
        public Range ActiveCell => wb.ActiveSheetObj?.SelectionRange?.Cells[1, 1] as Range;
        public void Activate() { wb.App.ActiveWorkbook = wb; }
    }

    public class Workbooks : IEnumerable
    {
        internal readonly _Application App;
        internal readonly List<Workbook> List = new List<Workbook>();
        internal Workbooks(_Application app) { App = app; }

        public int Count => List.Count;
        public _Application Application => App;
        public object Parent => App;

        [IndexerName("Item")]
        public Workbook this[object Index]
        {
            get
            {
                if (Index is string s) return List.First(w => string.Equals(w.Name, s, StringComparison.OrdinalIgnoreCase));
                return List[Convert.ToInt32(Index) - 1];
            }
        }

        /// <summary>A new workbook with SheetsInNewWorkbook sheets (Sheet1, Sheet2, ...), or a copy of a template file.</summary>
        public Workbook Add(object Template = null)
        {
            Workbook wb;
            if (!X.Missing(Template) && Template is string path && File.Exists(X.FixPath(path)))
            {
                wb = Workbook.Load(App, X.FixPath(path));
                wb.FullNameSet = false;
                wb.FilePath = null;
                wb.Name = "Book" + (++App.BookCounter);
            }
            else
            {
                wb = new Workbook(App, "Book" + (++App.BookCounter));
                bool chartSheet = !X.Missing(Template) && !(Template is string) && Convert.ToInt32(Template) == (int)XlSheetType.xlChart;
                int n = X.Missing(Template) ? App.SheetsInNewWorkbook : 1;
                for (int i = 1; i <= n; i++) wb.NewSheet("Sheet" + i, -1);
                wb.ActiveSheetObj = wb.Sheets.List[0];
            }
            List.Add(wb);
            App.ActiveWorkbook = wb;
            return wb;
        }

        public Workbook Open(object Filename, object UpdateLinks = null, object ReadOnly = null, object Format = null,
            object Password = null, object WriteResPassword = null, object IgnoreReadOnlyRecommended = null,
            object Origin = null, object Delimiter = null, object Editable = null, object Notify = null,
            object Converter = null, object AddToMru = null, object Local = null, object CorruptLoad = null)
        {
            string path = X.FixPath(Convert.ToString(Filename));
            if (!File.Exists(path)) throw new FileNotFoundException("'" + Filename + "' could not be found.", Convert.ToString(Filename));
            Workbook wb = Workbook.Load(App, path);
            List.Add(wb);
            App.ActiveWorkbook = wb;
            return wb;
        }

        public Workbook _Open(object Filename, object UpdateLinks = null, object ReadOnly = null, object Format = null,
            object Password = null, object WriteResPassword = null, object IgnoreReadOnlyRecommended = null,
            object Origin = null, object Delimiter = null, object Editable = null, object Notify = null,
            object Converter = null, object AddToMru = null)
            => Open(Filename, UpdateLinks, ReadOnly, Format, Password, WriteResPassword, IgnoreReadOnlyRecommended, Origin, Delimiter, Editable, Notify, Converter, AddToMru);

        public void Close() { foreach (var w in List.ToArray()) w.Close(false); }
        public IEnumerator GetEnumerator() => List.GetEnumerator();
    }

    /// <summary>Excel.Workbook (and its _Workbook face).</summary>
    public class _Workbook
    {
        internal _Application App;
        internal XLWorkbook Xl;
        internal Sheets SheetsObj;
        internal Worksheet ActiveSheetObj;
        internal string FilePath;
        internal bool FullNameSet;
        internal string ShownFile;
        internal MemoryStream KeptStream;
        internal Window Window;
        internal readonly List<Chart> ChartSheets = new List<Chart>();
        /// <summary>The chart of an embedded "Excel.Chart" object (a chart over Sheet1).</summary>
        internal ChartObject EmbeddedChart;

        internal _Workbook() { }

        internal void Init(_Application app, string name)
        {
            App = app; Name = name;
            Xl = new XLWorkbook();
            SheetsObj = new Sheets((Workbook)this, null);
            Window = new Window((Workbook)this);
            CustomDocumentProperties = new DocumentProperties();
            BuiltinDocumentProperties = new DocumentProperties();
        }

        public string Name { get; internal set; }
        public string FullName => FilePath ?? Name;
        public string Path => FilePath == null ? "" : System.IO.Path.GetDirectoryName(FilePath);
        public Sheets Sheets => SheetsObj;
        public Sheets Worksheets => SheetsObj;
        public Sheets Charts => new Sheets((Workbook)this, new List<Worksheet>());
        public object ActiveSheet => ActiveSheetObj;
        public Chart ActiveChart { get; internal set; }
        public _Application Application => App;
        public object Parent => App;
        public bool Saved { get; set; } = true;
        public bool CheckCompatibility { get; set; } = true;
        public bool Excel8CompatibilityMode { get; internal set; }
        public XlFileFormat FileFormat { get; internal set; } = XlFileFormat.xlOpenXMLWorkbook;
        public bool ReadOnly => false;
        public object CustomDocumentProperties { get; internal set; }
        public object BuiltinDocumentProperties { get; internal set; }

        public void Activate() { App.ActiveWorkbook = (Workbook)this; }

        internal Worksheet NewSheet(string name, int position)
        {
            var xl = position < 1 ? Xl.Worksheets.Add(name) : Xl.Worksheets.Add(name, position);
            var ws = new Worksheet((Workbook)this, xl);
            SheetsObj.List.Insert(xl.Position - 1, ws);
            return ws;
        }

        internal string NextSheetName()
        {
            for (int i = SheetsObj.List.Count + 1; ; i++)
            {
                string n = "Sheet" + i;
                if (!SheetsObj.List.Any(s => string.Equals(s.Name, n, StringComparison.OrdinalIgnoreCase))) return n;
            }
        }

        public void SaveAs(object Filename = null, object FileFormat = null, object Password = null, object WriteResPassword = null,
            object ReadOnlyRecommended = null, object CreateBackup = null, object AccessMode = null,
            object ConflictResolution = null, object AddToMru = null, object TextCodepage = null,
            object TextVisualLayout = null, object Local = null)
        {
            string path = X.Missing(Filename) ? (FilePath ?? System.IO.Path.Combine(Environment.CurrentDirectory, Name + ".xlsx")) : X.FixPath(Convert.ToString(Filename));
            XlFileFormat fmt = X.Missing(FileFormat) ? XlFileFormat.xlWorkbookDefault : (XlFileFormat)Convert.ToInt32(FileFormat);
            WriteTo(path, fmt);
            FilePath = System.IO.Path.GetFullPath(path);
            FullNameSet = true;
            Name = System.IO.Path.GetFileName(path);
            FileFormat = fmt;
            Saved = true;
        }

        public void SaveCopyAs(object Filename) => WriteTo(X.FixPath(Convert.ToString(Filename)), XlFileFormat.xlOpenXMLWorkbook);

        public void Save()
        {
            if (FilePath == null) SaveAs(System.IO.Path.Combine(Environment.CurrentDirectory, Name + ".xlsx"));
            else { WriteTo(FilePath, FileFormat); Saved = true; }
        }

        public void Close(object SaveChanges = null, object Filename = null, object RouteWorkbook = null)
        {
            if (X.Bool(SaveChanges, false))
            {
                if (!X.Missing(Filename)) SaveAs(Filename); else Save();
            }
            else if (App.Visible && !FullNameSet) App.WriteShownWorkbooks();
            App.Workbooks.List.Remove((Workbook)this);
            if (App.ActiveWorkbook == this) App.ActiveWorkbook = App.Workbooks.List.LastOrDefault();
        }

        public void PrintOut(object From = null, object To = null, object Copies = null, object Preview = null,
            object ActivePrinter = null, object PrintToFile = null, object Collate = null, object PrToFileName = null) { }

        /// <summary>Writes the workbook: CSV text for xlCSV/.csv/.txt names, else .xlsx content (whatever the name).</summary>
        internal void WriteTo(string path, XlFileFormat fmt)
        {
            string dir = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(path));
            Directory.CreateDirectory(dir);
            string ext = System.IO.Path.GetExtension(path).ToLowerInvariant();
            if (fmt == XlFileFormat.xlCSV || ext == ".csv" || fmt == XlFileFormat.xlTextWindows || fmt == XlFileFormat.xlUnicodeText || fmt == XlFileFormat.xlCurrentPlatformText || ext == ".txt")
            {
                char sep = (fmt == XlFileFormat.xlCSV || ext == ".csv") ? ',' : '\t';
                File.WriteAllText(path, ActiveSheetObj.ToDelimited(sep), Encoding.UTF8);
                return;
            }
            // Charts are not part of ClosedXML's model: they are listed on a hidden sheet "_charts".
            IXLWorksheet chartList = null;
            var charts = SheetsObj.List.SelectMany(s => s.ChartObjectList.Select(c => new { s, c })).ToList();
            if (charts.Count > 0)
            {
                chartList = Xl.Worksheets.Add(ExcelChartStore.SheetName);
                ExcelChartStore.Write(chartList, charts.Select(p => Tuple.Create(p.s.Name, p.c)).ToList());
                chartList.Visibility = XLWorksheetVisibility.VeryHidden;
            }
            var active = ActiveSheetObj?.Xl;
            try
            {
                if (active != null && active.Visibility == XLWorksheetVisibility.Visible) active.SetTabActive();
                if (!Xl.Worksheets.Any(w => w.Visibility == XLWorksheetVisibility.Visible) && Xl.Worksheets.Count > 0) Xl.Worksheets.First().Visibility = XLWorksheetVisibility.Visible;
                var props = (DocumentProperties)CustomDocumentProperties;
                foreach (DocumentProperty p in props.List)
                {
                    if (Xl.CustomProperties.Any(c => c.Name == p.Name)) Xl.CustomProperties.Delete(p.Name);
                    Xl.CustomProperties.Add(p.Name, Convert.ToString(p.Value));
                }
                // ClosedXML reads the last stream it saved to (or loaded from) on the next save: keep it open.
                var ms = new MemoryStream();
                Xl.SaveAs(ms);
                File.WriteAllBytes(path, ms.ToArray());
                KeptStream = ms;
            }
            finally
            {
                if (chartList != null) Xl.Worksheets.Delete(chartList.Name);
            }
        }

        internal static Workbook Load(_Application app, string path)
        {
            var wb = new Workbook();
            wb.App = app;
            wb.Name = System.IO.Path.GetFileName(path);
            wb.Window = new Window(wb);
            wb.CustomDocumentProperties = new DocumentProperties();
            wb.BuiltinDocumentProperties = new DocumentProperties();
            wb.FilePath = System.IO.Path.GetFullPath(path);
            wb.FullNameSet = true;
            string ext = System.IO.Path.GetExtension(path).ToLowerInvariant();
            byte[] head = new byte[4];
            using (var fs = File.OpenRead(path)) fs.Read(head, 0, 4);
            bool zip = head[0] == (byte)'P' && head[1] == (byte)'K';
            if (head[0] == 0xD0 && head[1] == 0xCF && head[2] == 0x11 && head[3] == 0xE0)
                throw new System.Runtime.InteropServices.COMException("The file '" + path + "' is in the binary Excel 97-2003 format, which this stand-in does not read (save it as .xlsx or .csv).");
            if (zip)
            {
                wb.KeptStream = new MemoryStream(File.ReadAllBytes(path));
                wb.Xl = new XLWorkbook(wb.KeptStream);
                wb.SheetsObj = new Sheets(wb, null);
                List<Tuple<string, ChartObject>> charts = null;
                var store = wb.Xl.Worksheets.FirstOrDefault(w => w.Name == ExcelChartStore.SheetName);
                if (store != null)
                {
                    charts = ExcelChartStore.Read(store);
                    wb.Xl.Worksheets.Delete(store.Name);
                }
                foreach (var x in wb.Xl.Worksheets.OrderBy(w => w.Position)) wb.SheetsObj.List.Add(new Worksheet(wb, x));
                foreach (var p in wb.Xl.CustomProperties) ((DocumentProperties)wb.CustomDocumentProperties).Add(p.Name, false, MsoDocProperties.msoPropertyTypeString, p.Value);
                if (charts != null)
                    foreach (var t in charts)
                    {
                        var ws = wb.SheetsObj.List.FirstOrDefault(s => s.Name == t.Item1);
                        if (ws != null) { t.Item2.SheetObj = ws; ws.ChartObjectList.Add(t.Item2); }
                    }
                wb.ActiveSheetObj = wb.SheetsObj.List.FirstOrDefault(s => s.Xl.TabActive) ?? wb.SheetsObj.List.FirstOrDefault();
                wb.FileFormat = ext == ".xls" ? XlFileFormat.xlExcel8 : XlFileFormat.xlOpenXMLWorkbook;
            }
            else
            {
                // Text: .csv is comma separated, anything else tab separated (as Excel opens .txt).
                wb.Xl = new XLWorkbook();
                wb.SheetsObj = new Sheets(wb, null);
                string sheetName = System.IO.Path.GetFileNameWithoutExtension(path);
                if (sheetName.Length > 31) sheetName = sheetName.Substring(0, 31);
                var ws = wb.NewSheet(sheetName, -1);
                string text = File.ReadAllText(path);
                char sep = ext == ".csv" ? ',' : '\t';
                if (ext != ".csv" && ext != ".txt" && text.IndexOf('\t') < 0 && text.IndexOf(',') >= 0) sep = ',';
                ws.PutDelimited(1, 1, text, sep, true);
                wb.ActiveSheetObj = ws;
                wb.FileFormat = ext == ".csv" ? XlFileFormat.xlCSV : XlFileFormat.xlTextWindows;
            }
            return wb;
        }
    }

    public class Workbook : _Workbook
    {
        internal Workbook() { }
        internal Workbook(_Application app, string name) { Init(app, name); }
    }

    /// <summary>Sheets / Worksheets collections (1-based, by index or name).</summary>
    public class Sheets : IEnumerable
    {
        internal readonly Workbook Wb;
        internal readonly List<Worksheet> List;
        private readonly bool view;
        internal Sheets(Workbook wb, List<Worksheet> subset)
        {
            Wb = wb;
            view = subset != null;
            List = subset ?? new List<Worksheet>();
        }

        public int Count => List.Count;
        public _Application Application => Wb.App;
        public object Parent => Wb;
        public HPageBreaks HPageBreaks => new HPageBreaks(List);

        [IndexerName("Item")]
        public Worksheet this[object Index]
        {
            get
            {
                if (Index is string s)
                {
                    var ws = List.FirstOrDefault(w => string.Equals(w.Name, s, StringComparison.OrdinalIgnoreCase));
                    if (ws == null) throw new IndexOutOfRangeException("Subscript out of range: no sheet named '" + s + "'");
                    return ws;
                }
                int i = Convert.ToInt32(Index);
                if (i < 1 || i > List.Count) throw new IndexOutOfRangeException("Subscript out of range: sheet " + i);
                return List[i - 1];
            }
        }

        /// <summary>New sheet(s) before the active sheet (or Before/After the given sheet); the new sheet becomes active.</summary>
        public object Add(object Before = null, object After = null, object Count = null, object Type = null)
        {
            int n = X.Int(Count, 1);
            Worksheet last = null;
            for (int k = 0; k < n; k++)
            {
                int pos;
                if (!X.Missing(Before)) pos = ((Worksheet)Before).Index;
                else if (!X.Missing(After)) pos = ((Worksheet)After).Index + 1;
                else pos = Wb.ActiveSheetObj?.Index ?? 1;
                last = Wb.NewSheet(Wb.NextSheetName(), Math.Min(pos, Wb.SheetsObj.List.Count + 1));
                Wb.ActiveSheetObj = last;
            }
            return last;
        }

        public void Select(object Replace = null) { if (List.Count > 0) List[0].Select(); }
        public void Delete() { foreach (var s in List.ToArray()) s.Delete(); }
        public IEnumerator GetEnumerator() => List.ToList().GetEnumerator();
    }

    public class HPageBreaks
    {
        private readonly List<Worksheet> sheets;
        internal HPageBreaks(List<Worksheet> s) { sheets = s; }
        public int Count => sheets.Sum(s => s.Xl.PageSetup.RowBreaks.Count);
        /// <summary>A page break above the row of Before on its sheet.</summary>
        public object Add(object Before)
        {
            var r = (Range)Before;
            if (r.R1 > 1) r.Sheet.Xl.PageSetup.AddHorizontalPageBreak(r.R1 - 1);
            return null;
        }
    }

    /// <summary>Excel.Worksheet.</summary>
    public class _Worksheet
    {
        internal Workbook Wb;
        internal IXLWorksheet Xl;
        internal Range SelectionRange;
        internal readonly List<ChartObject> ChartObjectList = new List<ChartObject>();

        internal void Init(Workbook wb, IXLWorksheet xl)
        {
            Wb = wb; Xl = xl;
            SelectionRange = new XRange((Worksheet)this, 1, 1, 1, 1);
            PageSetup = new PageSetup((Worksheet)this);
        }

        public string Name { get => Xl.Name; set => Xl.Name = value; }
        public int Index => Wb.SheetsObj.List.IndexOf((Worksheet)this) + 1;
        public object Parent => Wb;
        public _Application Application => Wb.App;
        public PageSetup PageSetup { get; private set; }
        public string CodeName => Name;
        public object Next => Index < Wb.Sheets.Count ? Wb.Sheets[Index + 1] : null;
        public bool ProtectContents => Xl.IsProtected;

        public XlSheetVisibility Visible
        {
            get => Xl.Visibility == XLWorksheetVisibility.Visible ? XlSheetVisibility.xlSheetVisible
                 : Xl.Visibility == XLWorksheetVisibility.Hidden ? XlSheetVisibility.xlSheetHidden : XlSheetVisibility.xlSheetVeryHidden;
            set => Xl.Visibility = value == XlSheetVisibility.xlSheetVisible ? XLWorksheetVisibility.Visible
                 : value == XlSheetVisibility.xlSheetHidden ? XLWorksheetVisibility.Hidden : XLWorksheetVisibility.VeryHidden;
        }

        public Range Cells => new XRange((Worksheet)this, 1, 1, XRange.MaxRow, XRange.MaxCol, RangeKind.Cells);
        public Range Rows => new XRange((Worksheet)this, 1, 1, XRange.MaxRow, XRange.MaxCol, RangeKind.Rows);
        public Range Columns => new XRange((Worksheet)this, 1, 1, XRange.MaxRow, XRange.MaxCol, RangeKind.Columns);

        /// <summary>Range("A1"), Range("A1:B2"), Range("B:Z"), Range("3:5"), Range(cell1, cell2).</summary>
        public Range Range(object Cell1, object Cell2 = null) => Cells.SubRange(Cell1, Cell2);
        public Range get_Range(object Cell1, object Cell2 = null) => Range(Cell1, Cell2);

        /// <summary>The block from the first to the last cell holding a value (or a merge).</summary>
        public Range UsedRange
        {
            get
            {
                var u = Xl.RangeUsed(XLCellsUsedOptions.Contents | XLCellsUsedOptions.MergedRanges);
                if (u == null) return new XRange((Worksheet)this, 1, 1, 1, 1);
                return new XRange((Worksheet)this, u.RangeAddress.FirstAddress.RowNumber, u.RangeAddress.FirstAddress.ColumnNumber,
                    u.RangeAddress.LastAddress.RowNumber, u.RangeAddress.LastAddress.ColumnNumber);
            }
        }

        public void Activate() { Wb.ActiveSheetObj = (Worksheet)this; Wb.App.ActiveWorkbook = Wb; }
        public void Select(object Replace = null)
        {
            bool replace = X.Bool(Replace, true);
            if (replace) foreach (var s in Wb.SheetsObj.List) s.Xl.TabSelected = false;
            Xl.TabSelected = true;
            Activate();
        }

        public void Delete()
        {
            Wb.Xl.Worksheets.Delete(Xl.Name);
            Wb.SheetsObj.List.Remove((Worksheet)this);
            if (Wb.ActiveSheetObj == this) Wb.ActiveSheetObj = Wb.SheetsObj.List.FirstOrDefault();
        }

        /// <summary>Copies the sheet (cells, formats, charts) before/after a sheet of any open workbook, or into a new workbook.</summary>
        public void Copy(object Before = null, object After = null)
        {
            Worksheet anchor = !X.Missing(Before) ? (Worksheet)Before : !X.Missing(After) ? (Worksheet)After : null;
            Workbook target = anchor?.Wb ?? Wb.App.Workbooks.Add();
            string name = Name;
            for (int i = 2; target.SheetsObj.List.Any(w => string.Equals(w.Name, name, StringComparison.OrdinalIgnoreCase)); i++)
            {
                string suffix = " (" + i + ")";
                name = (Name.Length + suffix.Length > 31 ? Name.Substring(0, 31 - suffix.Length) : Name) + suffix;
            }
            int pos = anchor == null ? target.SheetsObj.List.Count + 1 : (!X.Missing(Before) ? anchor.Index : anchor.Index + 1);
            var xl = Xl.CopyTo(target.Xl, name, pos);
            var ws = new Worksheet(target, xl);
            target.SheetsObj.List.Insert(pos - 1, ws);
            foreach (var co in ChartObjectList) ws.ChartObjectList.Add(co.CloneTo(ws));
            target.ActiveSheetObj = ws;
            Wb.App.ActiveWorkbook = target;
        }

        public void Move(object Before = null, object After = null)
        {
            var list = Wb.SheetsObj.List;
            list.Remove((Worksheet)this);
            int idx = !X.Missing(Before) ? list.IndexOf((Worksheet)Before) : !X.Missing(After) ? list.IndexOf((Worksheet)After) + 1 : list.Count;
            list.Insert(idx, (Worksheet)this);
            Xl.Position = idx + 1;
        }

        /// <summary>Pastes the clipboard's text (rows on lines, cells split by tabs) at Destination or the selected cell.</summary>
        public void Paste(object Destination = null, object Link = null)
        {
            Range at = X.Missing(Destination) ? SelectionRange : (XRange)Destination;
            PutDelimited(at.R1, at.C1, X.ClipboardText(), '\t', false);
        }

        public void Protect(object Password = null, object DrawingObjects = null, object Contents = null, object Scenarios = null,
            object UserInterfaceOnly = null) { Xl.Protect(); }
        public void Unprotect(object Password = null) { Xl.Unprotect(); }

        public object ChartObjects(object Index = null)
        {
            var c = new ChartObjects((Worksheet)this);
            return X.Missing(Index) ? (object)c : c[Index];
        }

        /// <summary>The drawing objects of the sheet: here its charts.</summary>
        public object DrawingObjects(object Index = null) => ChartObjects(Index);

        public void PrintOut(object From = null, object To = null, object Copies = null, object Preview = null,
            object ActivePrinter = null, object PrintToFile = null, object Collate = null, object PrToFileName = null) { }

        internal void PutDelimited(int row, int col, string text, char sep, bool csvQuotes)
        {
            if (string.IsNullOrEmpty(text)) return;
            var lines = text.Replace("\r\n", "\n").Replace('\r', '\n').Split('\n').ToList();
            if (lines.Count > 0 && lines[lines.Count - 1] == "") lines.RemoveAt(lines.Count - 1);
            for (int i = 0; i < lines.Count; i++)
            {
                var fields = csvQuotes ? SplitCsv(lines[i], sep) : lines[i].Split(sep);
                for (int j = 0; j < fields.Length; j++)
                {
                    if (fields[j].Length == 0) continue;
                    XRange.PutTyped(Xl.Cell(row + i, col + j), fields[j]);
                }
            }
        }

        internal static string[] SplitCsv(string line, char sep)
        {
            var res = new List<string>();
            var sb = new StringBuilder();
            bool q = false;
            for (int i = 0; i < line.Length; i++)
            {
                char ch = line[i];
                if (q)
                {
                    if (ch == '"' && i + 1 < line.Length && line[i + 1] == '"') { sb.Append('"'); i++; }
                    else if (ch == '"') q = false;
                    else sb.Append(ch);
                }
                else if (ch == '"') q = true;
                else if (ch == sep) { res.Add(sb.ToString()); sb.Clear(); }
                else sb.Append(ch);
            }
            res.Add(sb.ToString());
            return res.ToArray();
        }

        internal string ToDelimited(char sep)
        {
            var u = UsedRange;
            var sb = new StringBuilder();
            for (int r = 1; r <= u.R2; r++)
            {
                for (int c = 1; c <= u.C2; c++)
                {
                    if (c > 1) sb.Append(sep);
                    string t = Xl.Cell(r, c).GetFormattedString();
                    if (sep == ',' && (t.IndexOf(',') >= 0 || t.IndexOf('"') >= 0 || t.IndexOf('\n') >= 0)) t = "\"" + t.Replace("\"", "\"\"") + "\"";
                    sb.Append(t);
                }
                sb.Append("\r\n");
            }
            return sb.ToString();
        }
    }

    public class Worksheet : _Worksheet
    {
        internal Worksheet(Workbook wb, IXLWorksheet xl) { Init(wb, xl); }
    }

    public class PageSetup
    {
        private readonly Worksheet ws;
        internal PageSetup(Worksheet w) { ws = w; }
        private IXLPageSetup P => ws.Xl.PageSetup;

        public XlPageOrientation Orientation
        {
            get => P.PageOrientation == XLPageOrientation.Landscape ? XlPageOrientation.xlLandscape : XlPageOrientation.xlPortrait;
            set => P.PageOrientation = value == XlPageOrientation.xlLandscape ? XLPageOrientation.Landscape : XLPageOrientation.Portrait;
        }
        private string cf = "", lf = "", rf = "", ch = "", lh = "", rh = "";
        public string CenterFooter { get => cf; set { cf = value ?? ""; P.Footer.Center.Clear(); P.Footer.Center.AddText(cf); } }
        public string LeftFooter { get => lf; set { lf = value ?? ""; P.Footer.Left.Clear(); P.Footer.Left.AddText(lf); } }
        public string RightFooter { get => rf; set { rf = value ?? ""; P.Footer.Right.Clear(); P.Footer.Right.AddText(rf); } }
        public string CenterHeader { get => ch; set { ch = value ?? ""; P.Header.Center.Clear(); P.Header.Center.AddText(ch); } }
        public string LeftHeader { get => lh; set { lh = value ?? ""; P.Header.Left.Clear(); P.Header.Left.AddText(lh); } }
        public string RightHeader { get => rh; set { rh = value ?? ""; P.Header.Right.Clear(); P.Header.Right.AddText(rh); } }
        public string PrintTitleRows { get; set; } = "";
        public string PrintTitleColumns { get; set; } = "";
        public string PrintArea { get; set; } = "";
        public object Zoom { get; set; } = 100;
        public object FitToPagesWide { get => P.PagesWide; set { if (value is int || value is short || value is double) P.PagesWide = Convert.ToInt32(value); } }
        public object FitToPagesTall { get => P.PagesTall; set { if (value is int || value is short || value is double) P.PagesTall = Convert.ToInt32(value); } }
        public bool CenterHorizontally { get => P.CenterHorizontally; set => P.CenterHorizontally = value; }
        public bool CenterVertically { get => P.CenterVertically; set => P.CenterVertically = value; }
        public bool PrintGridlines { get => P.ShowGridlines; set => P.ShowGridlines = value; }
        public double LeftMargin { get; set; } = 50.4;
        public double RightMargin { get; set; } = 50.4;
        public double TopMargin { get; set; } = 54;
        public double BottomMargin { get; set; } = 54;
        public double HeaderMargin { get; set; } = 21.6;
        public double FooterMargin { get; set; } = 21.6;
        public object PaperSize { get; set; } = 1;
        public object PrintComments { get; set; } = -4142;
    }
}
