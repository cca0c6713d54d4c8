// Stand-in for the Office object model: PowerPoint's Application, Presentations, Presentation,
// Slides, Slide, windows, selection and slide show (Microsoft.Office.Interop.PowerPoint), as this
// project's add-in (014) and the host example drive them. Presentations keep their slides, shapes,
// text, tags and tables; the application raises its events (NewPresentation, PresentationOpen,
// PresentationNewSlide, PresentationSave, PresentationClose(Final), WindowActivate,
// WindowSelectionChange, SlideSelectionChanged, SlideShowBegin, SlideShowOnNext, SlideShowNextBuild,
// SlideShowNextSlide, SlideShowEnd) when the code or the host drives it. Save/SaveAs/SaveCopyAs write
// a plain XML file (see PowerPointFile.cs) and Presentations.Open reads it back. Nothing is drawn.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using Microsoft.Office.Core;

namespace Microsoft.Office.Interop.PowerPoint
{
    internal static class P
    {
        public static bool Missing(object o) => o == null || o is System.Reflection.Missing || o is DBNull;
        public static bool Tri(object o, bool def)
        {
            if (Missing(o)) return def;
            if (o is bool b) return b;
            return Convert.ToInt32(o) != 0;
        }
        public static MsoTriState TS(bool b) => b ? MsoTriState.msoTrue : MsoTriState.msoFalse;
        public static bool B(MsoTriState t) => t != MsoTriState.msoFalse;
        public static string FixPath(string p) => p == null ? null : (Path.DirectorySeparatorChar == '\\' ? p : p.Replace('\\', '/'));
    }

    public delegate void EApplication_WindowSelectionChangeEventHandler(Selection Sel);
    public delegate void EApplication_WindowBeforeRightClickEventHandler(Selection Sel, ref bool Cancel);
    public delegate void EApplication_WindowBeforeDoubleClickEventHandler(Selection Sel, ref bool Cancel);
    public delegate void EApplication_PresentationCloseEventHandler(Presentation Pres);
    public delegate void EApplication_PresentationCloseFinalEventHandler(Presentation Pres);
    public delegate void EApplication_PresentationSaveEventHandler(Presentation Pres);
    public delegate void EApplication_PresentationBeforeSaveEventHandler(Presentation Pres, ref bool Cancel);
    public delegate void EApplication_PresentationOpenEventHandler(Presentation Pres);
    public delegate void EApplication_NewPresentationEventHandler(Presentation Pres);
    public delegate void EApplication_PresentationNewSlideEventHandler(Slide Sld);
    public delegate void EApplication_WindowActivateEventHandler(Presentation Pres, DocumentWindow Wn);
    public delegate void EApplication_WindowDeactivateEventHandler(Presentation Pres, DocumentWindow Wn);
    public delegate void EApplication_SlideShowBeginEventHandler(SlideShowWindow Wn);
    public delegate void EApplication_SlideShowNextBuildEventHandler(SlideShowWindow Wn);
    public delegate void EApplication_SlideShowNextSlideEventHandler(SlideShowWindow Wn);
    public delegate void EApplication_SlideShowOnNextEventHandler(SlideShowWindow Wn);
    public delegate void EApplication_SlideShowOnPreviousEventHandler(SlideShowWindow Wn);
    public delegate void EApplication_SlideShowEndEventHandler(Presentation Pres);
    public delegate void EApplication_PresentationPrintEventHandler(Presentation Pres);
    public delegate void EApplication_SlideSelectionChangedEventHandler(SlideRange SldRange);
    public delegate void EApplication_ColorSchemeChangedEventHandler(SlideRange SldRange);

    /// <summary>PowerPoint.Application (also its _Application face).</summary>
    public partial class _Application
    {
        internal readonly List<SlideShowWindow> ShowWindows = new List<SlideShowWindow>();
        internal Presentation Active;
        internal static _Application Current;

        public _Application()
        {
            Presentations = new Presentations(this);
            CommandBars = new CommandBars();
            Current = this;
        }

        public event EApplication_WindowSelectionChangeEventHandler WindowSelectionChange;
        public event EApplication_WindowBeforeRightClickEventHandler WindowBeforeRightClick;
        public event EApplication_WindowBeforeDoubleClickEventHandler WindowBeforeDoubleClick;
        public event EApplication_PresentationCloseEventHandler PresentationClose;
        public event EApplication_PresentationCloseFinalEventHandler PresentationCloseFinal;
        public event EApplication_PresentationSaveEventHandler PresentationSave;
        public event EApplication_PresentationBeforeSaveEventHandler PresentationBeforeSave;
        public event EApplication_PresentationOpenEventHandler PresentationOpen;
        public event EApplication_NewPresentationEventHandler NewPresentation;
        public event EApplication_PresentationNewSlideEventHandler PresentationNewSlide;
        public event EApplication_WindowActivateEventHandler WindowActivate;
        public event EApplication_WindowDeactivateEventHandler WindowDeactivate;
        public event EApplication_SlideShowBeginEventHandler SlideShowBegin;
        public event EApplication_SlideShowNextBuildEventHandler SlideShowNextBuild;
        public event EApplication_SlideShowNextSlideEventHandler SlideShowNextSlide;
        public event EApplication_SlideShowOnNextEventHandler SlideShowOnNext;
        public event EApplication_SlideShowOnPreviousEventHandler SlideShowOnPrevious;
        public event EApplication_SlideShowEndEventHandler SlideShowEnd;
        public event EApplication_PresentationPrintEventHandler PresentationPrint;
        public event EApplication_SlideSelectionChangedEventHandler SlideSelectionChanged;
        public event EApplication_ColorSchemeChangedEventHandler ColorSchemeChanged;

        internal void OnWindowSelectionChange(Selection s) => WindowSelectionChange?.Invoke(s);
        internal void OnPresentationClose(Presentation p) => PresentationClose?.Invoke(p);
        internal void OnPresentationCloseFinal(Presentation p) => PresentationCloseFinal?.Invoke(p);
        internal void OnPresentationSave(Presentation p) => PresentationSave?.Invoke(p);
        internal bool OnPresentationBeforeSave(Presentation p) { bool c = false; PresentationBeforeSave?.Invoke(p, ref c); return c; }
        internal void OnPresentationOpen(Presentation p) => PresentationOpen?.Invoke(p);
        internal void OnNewPresentation(Presentation p) => NewPresentation?.Invoke(p);
        internal void OnPresentationNewSlide(Slide s) => PresentationNewSlide?.Invoke(s);
        internal void OnWindowActivate(Presentation p, DocumentWindow w) => WindowActivate?.Invoke(p, w);
        internal void OnWindowDeactivate(Presentation p, DocumentWindow w) => WindowDeactivate?.Invoke(p, w);
        internal void OnSlideShowBegin(SlideShowWindow w) => SlideShowBegin?.Invoke(w);
        internal void OnSlideShowNextBuild(SlideShowWindow w) => SlideShowNextBuild?.Invoke(w);
        internal void OnSlideShowNextSlide(SlideShowWindow w) => SlideShowNextSlide?.Invoke(w);
        internal void OnSlideShowOnNext(SlideShowWindow w) => SlideShowOnNext?.Invoke(w);
        internal void OnSlideShowOnPrevious(SlideShowWindow w) => SlideShowOnPrevious?.Invoke(w);
        internal void OnSlideShowEnd(Presentation p) => SlideShowEnd?.Invoke(p);
        internal void OnSlideSelectionChanged(SlideRange r) => SlideSelectionChanged?.Invoke(r);

        /// <summary>Right-click on the current selection (the host's context menu): true when the add-in cancels it.</summary>
        public bool RaiseWindowBeforeRightClick() { bool c = false; if (ActiveWindow != null) WindowBeforeRightClick?.Invoke(ActiveWindow.Selection, ref c); return c; }
        public bool RaiseWindowBeforeDoubleClick() { bool c = false; if (ActiveWindow != null) WindowBeforeDoubleClick?.Invoke(ActiveWindow.Selection, ref c); return c; }
        public void RaisePresentationPrint(Presentation Pres) => PresentationPrint?.Invoke(Pres);
        public void RaiseColorSchemeChanged(SlideRange SldRange) => ColorSchemeChanged?.Invoke(SldRange);

        public Presentations Presentations { get; }
        public Presentation ActivePresentation
        {
            get
            {
                if (Active == null) throw new System.Runtime.InteropServices.COMException("Application (unknown member) : Invalid request.  There is no active presentation.");
                return Active;
            }
        }
        public DocumentWindow ActiveWindow => Active?.WindowList.FirstOrDefault();
        public DocumentWindows Windows => new DocumentWindows(Presentations.List.SelectMany(p => p.WindowList).ToList());
        public SlideShowWindows SlideShowWindows => new SlideShowWindows(ShowWindows);
        public CommandBars CommandBars { get; }
        public LanguageSettings LanguageSettings { get; } = new LanguageSettings();
        public string Version => "14.0";
        public string Build => "4760";
        public string Name => "Microsoft PowerPoint";
        public string Caption { get; set; } = "Microsoft PowerPoint";
        public string OperatingSystem => Environment.OSVersion.ToString();
        /// <summary>The program folder (OFFICE_STUB_PPT_PATH, else the folder of the running program).</summary>
        public string Path
        {
            get
            {
                string p = Environment.GetEnvironmentVariable("OFFICE_STUB_PPT_PATH");
                return string.IsNullOrEmpty(p) ? AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/', '\\') : p;
            }
        }
        public int HWND => 0;
        public MsoTriState Visible { get; set; } = MsoTriState.msoTrue;
        public MsoTriState Active_ => MsoTriState.msoTrue;
        public PpWindowState WindowState { get; set; } = PpWindowState.ppWindowMaximized;
        public float Left { get; set; }
        public float Top { get; set; }
        public float Width { get; set; } = 1024;
        public float Height { get; set; } = 768;
        public int DisplayAlerts { get; set; } = 1;
        public object Assistant => null;
        public _Application Application => this;
        public void Activate() { }
        public object Run(string MacroName, params object[] safeArrayOfParams) => null;
        public void Help(string HelpFile = "vbapp10.chm", int ContextID = 0) { }
        /// <summary>Closes every presentation (raising the close events).</summary>
        public void Quit()
        {
            foreach (var p in Presentations.List.ToArray()) p.Close();
        }
    }

    public class Application : _Application { }
    public class ApplicationClass : Application { }

    public class Presentations : IEnumerable
    {
        internal readonly _Application App;
        internal readonly List<Presentation> List = new List<Presentation>();
        private int counter;
        internal Presentations(_Application app) { App = app; }
        public int Count => List.Count;
        public _Application Application => App;
        public object Parent => App;
        [IndexerName("Item")]
        public Presentation this[object Index]
        {
            get
            {
                if (Index is string s)
                {
                    var p = List.FirstOrDefault(x => string.Equals(x.Name, s, StringComparison.OrdinalIgnoreCase) || string.Equals(x.FullName, s, StringComparison.OrdinalIgnoreCase));
                    if (p == null) throw new System.Runtime.InteropServices.COMException("Presentations.Item : Integer out of range: no presentation '" + s + "'");
                    return p;
                }
                int i = Convert.ToInt32(Index);
                if (i < 1 || i > List.Count) throw new System.Runtime.InteropServices.COMException("Presentations.Item : Integer out of range. " + i + " is not in the valid range of 1 to " + List.Count + ".");
                return List[i - 1];
            }
        }

        /// <summary>A new empty presentation (raises NewPresentation; with a window it becomes the active one).</summary>
        public Presentation Add(MsoTriState WithWindow = MsoTriState.msoTrue)
        {
            var p = new Presentation(App, "Presentation" + (++counter));
            List.Add(p);
            if (P.B(WithWindow)) p.OpenWindow();
            App.OnNewPresentation(p);
            if (P.B(WithWindow)) p.ActivateWindow();
            return p;
        }

        /// <summary>Opens a presentation file written by Save/SaveAs (raises PresentationOpen).</summary>
        public Presentation Open(string FileName, MsoTriState ReadOnly = MsoTriState.msoFalse, MsoTriState Untitled = MsoTriState.msoFalse, MsoTriState WithWindow = MsoTriState.msoTrue)
        {
            string path = P.FixPath(FileName);
            if (!File.Exists(path)) throw new System.Runtime.InteropServices.COMException("PowerPoint could not open the file '" + FileName + "'.");
            var p = new Presentation(App, System.IO.Path.GetFileName(path));
            PowerPointFile.Load(p, path);
            if (P.B(Untitled)) p.Name = "Presentation" + (++counter);
            else { p.FilePath = System.IO.Path.GetFullPath(path); }
            p.ReadOnlyFlag = P.B(ReadOnly);
            p.SavedFlag = true;
            List.Add(p);
            if (P.B(WithWindow)) p.OpenWindow();
            // The opened presentation is the active one when PresentationOpen arrives (handlers read ActiveWindow).
            if (P.B(WithWindow)) p.ActivateWindow();
            App.OnPresentationOpen(p);
            return p;
        }
        public Presentation Open2007(string FileName, MsoTriState ReadOnly = MsoTriState.msoFalse, MsoTriState Untitled = MsoTriState.msoFalse, MsoTriState WithWindow = MsoTriState.msoTrue, MsoTriState OpenAndRepair = MsoTriState.msoFalse)
            => Open(FileName, ReadOnly, Untitled, WithWindow);
        public IEnumerator GetEnumerator() => List.ToList().GetEnumerator();
    }

    /// <summary>PowerPoint.Presentation.</summary>
    public class _Presentation
    {
        internal _Application App;
        internal readonly List<DocumentWindow> WindowList = new List<DocumentWindow>();
        internal string FilePath;
        internal bool SavedFlag = true, ReadOnlyFlag;
        internal int NextSlideId = 256;

        internal void Init(_Application app, string name)
        {
            App = app; Name = name;
            Slides = new Slides((Presentation)this);
            Tags = new Tags();
            PageSetup = new PageSetup();
            SlideMaster = new Master((Presentation)this, "Office Theme");
            TitleMaster = new Master((Presentation)this, "Title Master");
            SlideShowSettings = new SlideShowSettings((Presentation)this);
            BuiltInDocumentProperties = new DocumentProperties();
            CustomDocumentProperties = new DocumentProperties();
        }

        public string Name { get; internal set; }
        public string FullName => FilePath ?? Name;
        public string Path => FilePath == null ? "" : System.IO.Path.GetDirectoryName(FilePath);
        public Slides Slides { get; private set; }
        public Tags Tags { get; private set; }
        public PageSetup PageSetup { get; private set; }
        public Master SlideMaster { get; private set; }
        public Master TitleMaster { get; private set; }
        public MsoTriState HasTitleMaster => MsoTriState.msoFalse;
        public SlideShowSettings SlideShowSettings { get; private set; }
        public SlideShowWindow SlideShowWindow => App.ShowWindows.FirstOrDefault(w => w.Presentation == this);
        public DocumentWindows Windows => new DocumentWindows(WindowList);
        public _Application Application => App;
        public object Parent => App;
        public object BuiltInDocumentProperties { get; private set; }
        public object CustomDocumentProperties { get; private set; }
        public MsoTriState Saved { get => P.TS(SavedFlag); set => SavedFlag = P.B(value); }
        public MsoTriState ReadOnly => P.TS(ReadOnlyFlag);
        public MsoTriState Final { get; set; } = MsoTriState.msoFalse;
        public PpDirection LayoutDirection { get; set; } = PpDirection.ppDirectionLeftToRight;
        public string TemplateName { get; internal set; } = "";
        public ColorSchemes ColorSchemes { get; } = new ColorSchemes();
        public int Windows_Count => WindowList.Count;

        internal void Dirty() { SavedFlag = false; }

        internal void OpenWindow() { if (WindowList.Count == 0) WindowList.Add(new DocumentWindow((Presentation)this)); }
        internal void ActivateWindow()
        {
            var old = App.Active;
            if (old != null && old != this && old.WindowList.Count > 0) App.OnWindowDeactivate(old, old.WindowList[0]);
            App.Active = (Presentation)this;
            if (WindowList.Count > 0) App.OnWindowActivate((Presentation)this, WindowList[0]);
        }

        public DocumentWindow NewWindow() { var w = new DocumentWindow((Presentation)this); WindowList.Add(w); ActivateWindow(); return w; }

        /// <summary>Writes the presentation to its file (raises PresentationSave).</summary>
        public void Save()
        {
            if (FilePath == null) { SaveAs(System.IO.Path.Combine(Environment.CurrentDirectory, Name + ".pptx")); return; }
            if (App.OnPresentationBeforeSave((Presentation)this)) return;
            PowerPointFile.Save((Presentation)this, FilePath);
            SavedFlag = true;
            App.OnPresentationSave((Presentation)this);
        }

        public void SaveAs(string FileName, PpSaveAsFileType FileFormat = PpSaveAsFileType.ppSaveAsDefault, MsoTriState EmbedTrueTypeFonts = MsoTriState.msoTriStateMixed)
        {
            if (App.OnPresentationBeforeSave((Presentation)this)) return;
            string path = P.FixPath(FileName);
            PowerPointFile.Save((Presentation)this, path);
            FilePath = System.IO.Path.GetFullPath(path);
            Name = System.IO.Path.GetFileName(path);
            SavedFlag = true;
            App.OnPresentationSave((Presentation)this);
        }

        public void SaveCopyAs(string FileName, PpSaveAsFileType FileFormat = PpSaveAsFileType.ppSaveAsDefault, MsoTriState EmbedTrueTypeFonts = MsoTriState.msoTriStateMixed)
        {
            PowerPointFile.Save((Presentation)this, P.FixPath(FileName));
        }

        /// <summary>Closes the presentation (PresentationClose, then PresentationCloseFinal).</summary>
        public void Close()
        {
            foreach (var w in App.ShowWindows.Where(x => x.Presentation == this).ToArray()) w.View.Exit();
            App.OnPresentationClose((Presentation)this);
            App.Presentations.List.Remove((Presentation)this);
            WindowList.Clear();
            if (App.Active == this)
            {
                App.Active = App.Presentations.List.LastOrDefault(p => p.WindowList.Count > 0);
                if (App.Active != null) App.OnWindowActivate(App.Active, App.Active.WindowList[0]);
            }
            App.OnPresentationCloseFinal((Presentation)this);
        }

        public void ApplyTemplate(string FileName) { TemplateName = System.IO.Path.GetFileName(P.FixPath(FileName)); }
        public void Export(string Path, string FilterName, int ScaleWidth = 0, int ScaleHeight = 0) { }
        public void PrintOut(int From = -1, int To = -1, string PrintToFile = "", int Copies = 0, MsoTriState Collate = MsoTriState.msoTriStateMixed) { }
        public void UpdateLinks() { }
    }

    public class Presentation : _Presentation
    {
        internal Presentation(_Application app, string name) { Init(app, name); }
    }

    public class PageSetup
    {
        public float SlideWidth { get; set; } = 720;
        public float SlideHeight { get; set; } = 540;
        public PpSlideSizeType SlideSize { get; set; } = PpSlideSizeType.ppSlideSizeOnScreen;
        public int FirstSlideNumber { get; set; } = 1;
        public MsoOrientation SlideOrientation { get; set; } = MsoOrientation.msoOrientationHorizontal;
        public MsoOrientation NotesOrientation { get; set; } = MsoOrientation.msoOrientationVertical;
    }

    public class ColorSchemes : IEnumerable
    {
        private readonly List<ColorScheme> list = new List<ColorScheme> { new ColorScheme() };
        public int Count => list.Count;
        [IndexerName("Item")] public ColorScheme this[int Index] => list[Index - 1];
        public ColorScheme Add(ColorScheme Scheme = null) { var c = new ColorScheme(); list.Add(c); return c; }
        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    /// <summary>A slide's colour scheme (eight RGB colours).</summary>
    public class ColorScheme
    {
        private readonly RGBColor[] colors =
        {
            new RGBColor(0xFFFFFF), new RGBColor(0x000000), new RGBColor(0x808080), new RGBColor(0x000000),
            new RGBColor(0xCC9900), new RGBColor(0x996633), new RGBColor(0xFFFFFF), new RGBColor(0x009999)
        };
        public int Count => 8;
        public RGBColor Colors(PpColorSchemeIndex SchemeColor) => colors[Math.Max(1, Math.Min(8, (int)SchemeColor)) - 1];
        internal int RgbOf(int index) => index >= 1 && index <= 8 ? colors[index - 1].RGB : 0;
        public void Delete() { }
    }

    public class RGBColor
    {
        internal RGBColor(int rgb) { RGB = rgb; }
        public int RGB { get; set; }
    }

    public class Master
    {
        private readonly Presentation pres;
        internal Master(Presentation p, string name) { pres = p; Name = name; Shapes = new Shapes(null, this); }
        public string Name { get; set; }
        public Shapes Shapes { get; }
        public float Width => pres.PageSetup.SlideWidth;
        public float Height => pres.PageSetup.SlideHeight;
        public TextStyles TextStyles { get; } = new TextStyles();
        public TimeLine TimeLine { get; } = new TimeLine();
        public ColorScheme ColorScheme { get; set; } = new ColorScheme();
        public ShapeRange Background => new ShapeRange(new List<Shape>());
        public HeadersFooters HeadersFooters { get; } = new HeadersFooters();
        public SlideShowTransition SlideShowTransition { get; } = new SlideShowTransition();
        public CustomLayouts CustomLayouts { get; } = new CustomLayouts();
        public object Parent => pres;
        public void Delete() { }
    }

    public class CustomLayouts : IEnumerable
    {
        private readonly List<CustomLayout> list = Enumerable.Range(1, 11).Select(i => new CustomLayout(i)).ToList();
        public int Count => list.Count;
        [IndexerName("Item")] public CustomLayout this[object Index] => list[Convert.ToInt32(Index) - 1];
        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }
    public class CustomLayout
    {
        internal CustomLayout(int i) { Index = i; Name = "Layout " + i; }
        public int Index { get; }
        public string Name { get; set; }
    }

    public class TextStyles
    {
        [IndexerName("Item")] public TextStyle this[PpTextStyleType Type] => new TextStyle();
    }
    public class TextStyle
    {
        public TextFrame TextFrame { get; } = new TextFrame(null);
        public Ruler Ruler { get; } = new Ruler();
        public TextStyleLevels Levels { get; } = new TextStyleLevels();
    }
    public class TextStyleLevels
    {
        [IndexerName("Item")] public TextStyleLevel this[int Level] => new TextStyleLevel();
    }
    public class TextStyleLevel
    {
        public Font Font { get; } = new Font(null);
        public ParagraphFormat ParagraphFormat { get; } = new ParagraphFormat(null);
    }

    public class HeadersFooters
    {
        public HeaderFooter Footer { get; } = new HeaderFooter();
        public HeaderFooter SlideNumber { get; } = new HeaderFooter();
        public HeaderFooter DateAndTime { get; } = new HeaderFooter();
        public HeaderFooter Header { get; } = new HeaderFooter();
        public MsoTriState DisplayOnTitleSlide { get; set; }
        public void Clear() { Footer.Visible = SlideNumber.Visible = DateAndTime.Visible = MsoTriState.msoFalse; }
    }
    public class HeaderFooter
    {
        public MsoTriState Visible { get; set; } = MsoTriState.msoFalse;
        public string Text { get; set; } = "";
    }

    // ---- slides -------------------------------------------------------------------------------------------

    public class Slides : IEnumerable
    {
        internal readonly Presentation Pres;
        internal readonly List<Slide> List = new List<Slide>();
        internal Slides(Presentation p) { Pres = p; }
        public int Count => List.Count;
        public object Parent => Pres;
        public _Application Application => Pres.App;

        [IndexerName("Item")]
        public Slide this[object Index]
        {
            get
            {
                if (Index is string s)
                {
                    var sl = List.FirstOrDefault(x => string.Equals(x.Name, s, StringComparison.OrdinalIgnoreCase));
                    if (sl == null) throw new System.Runtime.InteropServices.COMException("Slides.Item : Item " + s + " not found in the Slides collection.");
                    return sl;
                }
                int i = Convert.ToInt32(Index);
                if (i < 1 || i > List.Count) throw new System.Runtime.InteropServices.COMException("Slides.Item : Integer out of range. " + i + " is not in the valid range of 1 to " + List.Count + ".");
                return List[i - 1];
            }
        }

        /// <summary>A new slide at Index with the layout's placeholders (raises PresentationNewSlide).</summary>
        public Slide Add(int Index, PpSlideLayout Layout)
        {
            if (Index < 1 || Index > List.Count + 1) throw new System.Runtime.InteropServices.COMException("Slides.Add : Integer out of range. " + Index + " is not in the valid range of 1 to " + (List.Count + 1) + ".");
            var s = new Slide(Pres, Pres.NextSlideId++) { LayoutValue = Layout };
            List.Insert(Index - 1, s);
            s.Shapes.AddLayoutPlaceholders(Layout);
            Pres.Dirty();
            Pres.App.OnPresentationNewSlide(s);
            return s;
        }
        public Slide AddSlide(int Index, CustomLayout pCustomLayout) => Add(Index, (PpSlideLayout)Math.Max(1, pCustomLayout?.Index ?? 12));

        internal Slide InsertCopy(Slide copy, int index)
        {
            copy.ReId(Pres, Pres.NextSlideId++);
            List.Insert(Math.Max(0, Math.Min(index - 1, List.Count)), copy);
            Pres.Dirty();
            return copy;
        }

        public SlideRange Range(object Index = null)
        {
            if (P.Missing(Index)) return new SlideRange(List.ToList());
            if (Index is Array a) return new SlideRange(a.Cast<object>().Select(o => this[o]).ToList());
            return new SlideRange(new List<Slide> { this[Index] });
        }

        public Slide FindBySlideID(int SlideID)
        {
            var s = List.FirstOrDefault(x => x.SlideID == SlideID);
            if (s == null) throw new System.Runtime.InteropServices.COMException("Slides.FindBySlideID : Item not found.");
            return s;
        }

        /// <summary>Inserts slides SlideStart..SlideEnd of a saved presentation file after slide Index.</summary>
        public int InsertFromFile(string FileName, int Index, int SlideStart = 1, int SlideEnd = -1)
        {
            string path = P.FixPath(FileName);
            if (!File.Exists(path)) throw new System.Runtime.InteropServices.COMException("Slides.InsertFromFile : Could not open file " + FileName);
            var src = new Presentation(Pres.App, "insert");
            PowerPointFile.Load(src, path);
            int end = SlideEnd < 0 ? src.Slides.Count : Math.Min(SlideEnd, src.Slides.Count);
            int n = 0;
            for (int i = SlideStart; i <= end; i++)
            {
                var copy = PowerPointFile.CloneSlide(src.Slides.List[i - 1], Pres);
                InsertCopy(copy, Index + 1 + n);
                n++;
                Pres.App.OnPresentationNewSlide(copy);
            }
            return n;
        }

        /// <summary>Pastes slides copied with Slide.Copy/Cut after slide Index (or at the end).</summary>
        public SlideRange Paste(int Index = -1)
        {
            var res = new List<Slide>();
            int at = Index < 0 ? List.Count + 1 : Index;
            foreach (var s in Clipboard.Slides)
            {
                var copy = PowerPointFile.CloneSlide(s, Pres);
                InsertCopy(copy, at++);
                res.Add(copy);
                Pres.App.OnPresentationNewSlide(copy);
            }
            return new SlideRange(res);
        }

        public IEnumerator GetEnumerator() => List.ToList().GetEnumerator();
    }

    /// <summary>What Copy/Cut put on PowerPoint's clipboard (slides or shapes, kept as copies).</summary>
    internal static class Clipboard
    {
        public static List<Slide> Slides = new List<Slide>();
        public static List<Shape> Shapes = new List<Shape>();
    }

    /// <summary>PowerPoint.Slide.</summary>
    public class _Slide
    {
        internal Presentation Pres;
        internal PpSlideLayout LayoutValue = PpSlideLayout.ppLayoutBlank;

        internal void InitSlide(Presentation p, int id)
        {
            Pres = p; SlideID = id;
            Name = "Slide" + id;
            Shapes = new Shapes((Slide)this, null);
            Tags = new Tags();
            TimeLine = new TimeLine();
            SlideShowTransition = new SlideShowTransition();
        }
        internal void ReId(Presentation p, int id) { Pres = p; SlideID = id; if (Name.StartsWith("Slide")) Name = "Slide" + id; }

        public int SlideID { get; private set; }
        public string Name { get; set; }
        public int SlideIndex => Pres == null ? 0 : Pres.Slides.List.IndexOf((Slide)this) + 1;
        public int SlideNumber => SlideIndex + (Pres?.PageSetup.FirstSlideNumber ?? 1) - 1;
        public PpSlideLayout Layout { get => LayoutValue; set { LayoutValue = value; Shapes.AddLayoutPlaceholders(value, true); } }
        public Shapes Shapes { get; private set; }
        public Tags Tags { get; private set; }
        public TimeLine TimeLine { get; private set; }
        public SlideShowTransition SlideShowTransition { get; private set; }
        public Master Master => Pres.SlideMaster;
        public CustomLayout CustomLayout { get; set; } = new CustomLayout(1);
        public ColorScheme ColorScheme { get; set; } = new ColorScheme();
        public MsoTriState FollowMasterBackground { get; set; } = MsoTriState.msoTrue;
        public MsoTriState DisplayMasterShapes { get; set; } = MsoTriState.msoTrue;
        public ShapeRange Background => new ShapeRange(new List<Shape> { BackgroundShape });
        internal readonly Shape BackgroundShape = new Shape(null, "Background", MsoShapeType.msoAutoShape);
        public HeadersFooters HeadersFooters { get; } = new HeadersFooters();
        private Slide notes;
        /// <summary>The slide's notes page: placeholder 1 the slide image, placeholder 2 the notes text.</summary>
        public SlideRange NotesPage
        {
            get
            {
                if (notes == null)
                {
                    notes = new Slide(Pres, SlideID) { Name = "Notes" + SlideID };
                    notes.Shapes.AddPlaceholder(PpPlaceholderType.ppPlaceholderTitle);
                    notes.Shapes.AddPlaceholder(PpPlaceholderType.ppPlaceholderBody);
                }
                return new SlideRange(new List<Slide> { notes });
            }
        }
        public _Application Application => Pres.App;
        public object Parent => Pres;
        public int PrintSteps => 1 + TimeLine.MainSequence.ClickCount;

        public void Delete()
        {
            Pres.Slides.List.Remove((Slide)this);
            Pres.Dirty();
        }

        public SlideRange Duplicate()
        {
            var copy = PowerPointFile.CloneSlide((Slide)this, Pres);
            Pres.Slides.InsertCopy(copy, SlideIndex + 1);
            Pres.App.OnPresentationNewSlide(copy);
            return new SlideRange(new List<Slide> { copy });
        }

        public void MoveTo(int toPos)
        {
            var list = Pres.Slides.List;
            list.Remove((Slide)this);
            list.Insert(Math.Max(0, Math.Min(toPos - 1, list.Count)), (Slide)this);
            Pres.Dirty();
        }

        /// <summary>Selects the slide in the active window (raises SlideSelectionChanged and WindowSelectionChange).</summary>
        public void Select()
        {
            var w = Pres.WindowList.FirstOrDefault();
            w?.SelectSlides(new List<Slide> { (Slide)this });
        }

        public void Copy() { Clipboard.Slides = new List<Slide> { PowerPointFile.CloneSlide((Slide)this, null) }; Clipboard.Shapes = new List<Shape>(); }
        public void Cut() { Copy(); Delete(); }
        public void ApplyTemplate(string FileName) { }
        public void Export(string FileName, string FilterName, int ScaleWidth = 0, int ScaleHeight = 0) { }
    }

    public class Slide : _Slide
    {
        internal Slide(Presentation p, int id) { InitSlide(p, id); }
    }

    /// <summary>A set of slides; the single-slide members act on the first (as PowerPoint does for one slide).</summary>
    public class SlideRange : IEnumerable
    {
        internal readonly List<Slide> List;
        internal SlideRange(List<Slide> l) { List = l; }
        private Slide First
        {
            get
            {
                if (List.Count == 0) throw new System.Runtime.InteropServices.COMException("SlideRange (unknown member) : Invalid request.  Nothing appropriate is currently selected.");
                return List[0];
            }
        }
        public int Count => List.Count;
        [IndexerName("Item")]
        public Slide this[object Index]
        {
            get
            {
                if (Index is string s) return List.First(x => x.Name == s);
                int i = Convert.ToInt32(Index);
                if (i < 1 || i > List.Count) throw new System.Runtime.InteropServices.COMException("SlideRange.Item : Integer out of range. " + i + " is not in the valid range of 1 to " + List.Count + ".");
                return List[i - 1];
            }
        }
        public int SlideIndex => First.SlideIndex;
        public int SlideID => First.SlideID;
        public int SlideNumber => First.SlideNumber;
        public string Name { get => First.Name; set => First.Name = value; }
        public PpSlideLayout Layout { get => First.Layout; set { foreach (var s in List) s.Layout = value; } }
        public Shapes Shapes => First.Shapes;
        public Tags Tags => First.Tags;
        public TimeLine TimeLine => First.TimeLine;
        public SlideShowTransition SlideShowTransition => First.SlideShowTransition;
        public Master Master => First.Master;
        public ColorScheme ColorScheme { get => First.ColorScheme; set { foreach (var s in List) s.ColorScheme = value; } }
        public MsoTriState FollowMasterBackground { get => First.FollowMasterBackground; set { foreach (var s in List) s.FollowMasterBackground = value; } }
        public MsoTriState DisplayMasterShapes { get => First.DisplayMasterShapes; set { foreach (var s in List) s.DisplayMasterShapes = value; } }
        public ShapeRange Background => First.Background;
        public HeadersFooters HeadersFooters => First.HeadersFooters;
        public object Parent => First.Parent;
        public _Application Application => First.Application;
        public void Delete() { foreach (var s in List.ToArray()) s.Delete(); }
        public void Select() { if (List.Count > 0) List[0].Pres.WindowList.FirstOrDefault()?.SelectSlides(List.ToList()); }
        public SlideRange Duplicate() => new SlideRange(List.SelectMany(s => s.Duplicate().List).ToList());
        public void MoveTo(int toPos) { foreach (var s in List) s.MoveTo(toPos); }
        public void Copy() { Clipboard.Slides = List.Select(s => PowerPointFile.CloneSlide(s, null)).ToList(); Clipboard.Shapes = new List<Shape>(); }
        public void Cut() { Copy(); Delete(); }
        public void ApplyTemplate(string FileName) { }
        public IEnumerator GetEnumerator() => List.ToList().GetEnumerator();
    }

    // ---- windows, selection ---------------------------------------------------------------------------------

    public class DocumentWindows : IEnumerable
    {
        private readonly List<DocumentWindow> list;
        internal DocumentWindows(List<DocumentWindow> l) { list = l; }
        public int Count => list.Count;
        [IndexerName("Item")] public DocumentWindow this[int Index] => list[Index - 1];
        public IEnumerator GetEnumerator() => list.ToList().GetEnumerator();
        public void Arrange(object arrangeStyle = null) { }
    }

    /// <summary>The editing window: its view (current slide, view type) and selection.</summary>
    public class DocumentWindow
    {
        internal readonly Presentation Pres;
        internal List<Slide> SelSlides = new List<Slide>();
        internal List<Shape> SelShapes = new List<Shape>();
        internal TextRange SelText;
        internal bool SlidesUnselected;   // nothing selected, e.g. the cursor between two thumbnails
        private PpViewType viewType = PpViewType.ppViewNormal;
        internal DocumentWindow(Presentation p) { Pres = p; View = new View(this); Selection = new Selection(this); }

        public Presentation Presentation => Pres;
        public View View { get; }
        public Selection Selection { get; }
        public _Application Application => Pres.App;
        public object Parent => Pres.App;
        public PpViewType ViewType
        {
            get => viewType;
            set { viewType = value; ClearShapeSelection(); }
        }
        public Panes Panes => new Panes(this);
        public Pane ActivePane => new Pane(this, 2);
        public PpWindowState WindowState { get; set; } = PpWindowState.ppWindowMaximized;
        public string Caption => Pres.Name;
        public int HWND => 0;
        public float Left { get; set; }
        public float Top { get; set; }
        public float Width { get; set; } = 1024;
        public float Height { get; set; } = 700;
        public MsoTriState Active => P.TS(Pres.App.Active == Pres);
        public MsoTriState BlackAndWhite { get; set; }
        public MsoTriState DisplaySlideMiniature { get; set; }
        public MsoTriState DisplayGridlines { get; set; }
        public void Activate() { Pres.ActivateWindow(); }
        public void Close() { Pres.WindowList.Remove(this); }
        public void LargeScroll(int Down = 1, int Up = 0, int ToRight = 0, int ToLeft = 0) { }
        public void SmallScroll(int Down = 1, int Up = 0, int ToRight = 0, int ToLeft = 0) { }
        public int PointsToScreenPixelsX(float Points) => (int)(Points * 96 / 72);
        public int PointsToScreenPixelsY(float Points) => (int)(Points * 96 / 72);
        public object RangeFromPoint(int X, int Y) => null;

        internal Slide CurrentSlide
        {
            get
            {
                SelSlides.RemoveAll(s => s.Pres != Pres || !Pres.Slides.List.Contains(s));
                if (SelSlides.Count == 0 && Pres.Slides.Count > 0) SelSlides.Add(Pres.Slides.List[0]);
                return SelSlides.FirstOrDefault();
            }
        }

        internal void SelectSlides(List<Slide> slides)
        {
            SelSlides = slides;
            SlidesUnselected = false;
            SelShapes = new List<Shape>();
            SelText = null;
            Pres.App.OnSlideSelectionChanged(new SlideRange(slides.ToList()));
            Pres.App.OnWindowSelectionChange(Selection);
        }

        internal void SelectShapes(List<Shape> shapes, bool replace)
        {
            var slide = shapes.Select(s => s.Slide).FirstOrDefault(s => s != null);
            if (slide != null && CurrentSlide != slide) SelSlides = new List<Slide> { slide };
            SlidesUnselected = false;
            if (replace) SelShapes = shapes.ToList(); else SelShapes.AddRange(shapes.Where(s => !SelShapes.Contains(s)));
            SelText = null;
            Pres.App.OnWindowSelectionChange(Selection);
        }

        internal void SelectText(TextRange r)
        {
            var sh = r.Body.Owner;
            if (sh != null && sh.Slide != null && CurrentSlide != sh.Slide) SelSlides = new List<Slide> { sh.Slide };
            SlidesUnselected = false;
            SelShapes = sh == null ? new List<Shape>() : new List<Shape> { sh };
            SelText = r;
            Pres.App.OnWindowSelectionChange(Selection);
        }

        internal void ClearShapeSelection()
        {
            if (SelShapes.Count == 0 && SelText == null) return;
            SelShapes = new List<Shape>(); SelText = null;
            Pres.App.OnWindowSelectionChange(Selection);
        }
    }

    public class Panes : IEnumerable
    {
        private readonly DocumentWindow w;
        internal Panes(DocumentWindow win) { w = win; }
        public int Count => 3;
        [IndexerName("Item")] public Pane this[int Index] => new Pane(w, Index);
        public IEnumerator GetEnumerator() => Enumerable.Range(1, 3).Select(i => this[i]).GetEnumerator();
    }

    public class Pane
    {
        private readonly DocumentWindow w; private readonly int index;
        internal Pane(DocumentWindow win, int i) { w = win; index = i; }
        public PpViewType ViewType => index == 1 ? PpViewType.ppViewThumbnails : index == 2 ? PpViewType.ppViewSlide : PpViewType.ppViewNotesPage;
        public MsoTriState Active => P.TS(index == 2);
        public void Activate() { }
    }

    /// <summary>The window's view: the slide shown, GotoSlide, Paste.</summary>
    public class View
    {
        private readonly DocumentWindow w;
        internal View(DocumentWindow win) { w = win; }
        public object Slide
        {
            get => w.CurrentSlide;
            set { if (value is Slide s) w.SelectSlides(new List<Slide> { s }); }
        }
        public PpViewType Type => w.ViewType;
        public int Zoom { get; set; } = 66;
        public MsoTriState ZoomToFit { get; set; } = MsoTriState.msoTrue;
        public MsoTriState DisplaySlideMiniature { get; set; }
        /// <summary>Shows slide Index (raises SlideSelectionChanged and WindowSelectionChange).</summary>
        public void GotoSlide(int Index) { w.SelectSlides(new List<Slide> { w.Pres.Slides[Index] }); }
        /// <summary>Pastes copied shapes onto the current slide, or copied slides after it.</summary>
        public void Paste()
        {
            if (Clipboard.Shapes.Count > 0 && w.CurrentSlide != null) w.CurrentSlide.Shapes.Paste();
            else if (Clipboard.Slides.Count > 0) w.Pres.Slides.Paste((w.CurrentSlide?.SlideIndex ?? 0) + 1);
        }
        public void PasteSpecial(object DataType = null, MsoTriState DisplayAsIcon = MsoTriState.msoFalse, string IconFileName = "", int IconIndex = 0, string IconLabel = "", MsoTriState Link = MsoTriState.msoFalse) => Paste();
    }

    /// <summary>The window's selection: slides, shapes or text.</summary>
    public class Selection
    {
        private readonly DocumentWindow w;
        internal Selection(DocumentWindow win) { w = win; }
        public PpSelectionType Type
        {
            get
            {
                if (w.SelText != null) return PpSelectionType.ppSelectionText;
                if (w.SelShapes.Count > 0) return PpSelectionType.ppSelectionShapes;
                if (w.SlidesUnselected) return PpSelectionType.ppSelectionNone;
                if (w.CurrentSlide != null && (w.ViewType == PpViewType.ppViewNormal || w.ViewType == PpViewType.ppViewSlideSorter || w.ViewType == PpViewType.ppViewSlide)) return PpSelectionType.ppSelectionSlides;
                return PpSelectionType.ppSelectionNone;
            }
        }
        public SlideRange SlideRange
        {
            get
            {
                var c = w.CurrentSlide;
                if (c == null || (w.SlidesUnselected && w.SelShapes.Count == 0 && w.SelText == null)) throw new System.Runtime.InteropServices.COMException("Selection (unknown member) : Invalid request.  Nothing appropriate is currently selected.");
                return new SlideRange(w.SelSlides.ToList());
            }
        }
        public ShapeRange ShapeRange
        {
            get
            {
                if (w.SelShapes.Count == 0) throw new System.Runtime.InteropServices.COMException("Selection (unknown member) : Invalid request.  Nothing appropriate is currently selected.");
                return new ShapeRange(w.SelShapes.ToList());
            }
        }
        public TextRange TextRange
        {
            get
            {
                if (w.SelText == null) throw new System.Runtime.InteropServices.COMException("Selection (unknown member) : Invalid request.  Nothing appropriate is currently selected.");
                return w.SelText;
            }
        }
        public MsoTriState HasChildShapeRange => MsoTriState.msoFalse;
        public ShapeRange ChildShapeRange => new ShapeRange(new List<Shape>());
        public object Parent => w;
        /// <summary>Clears the shape/text selection; with none, leaves no slide selected (Type = ppSelectionNone).</summary>
        public void Unselect()
        {
            if (w.SelShapes.Count > 0 || w.SelText != null) { w.ClearShapeSelection(); return; }
            if (w.SlidesUnselected) return;
            w.SlidesUnselected = true;
            w.Pres.App.OnWindowSelectionChange(this);
        }
        public void Copy() { if (w.SelShapes.Count > 0) ShapeRange.Copy(); else SlideRange.Copy(); }
        public void Cut() { Copy(); Delete(); }
        public void Delete()
        {
            if (w.SelText != null) w.SelText.Delete();
            else if (w.SelShapes.Count > 0) { foreach (var s in w.SelShapes.ToArray()) s.Delete(); w.ClearShapeSelection(); }
            else SlideRange.Delete();
        }
    }

    // ---- slide show ------------------------------------------------------------------------------------------

    public class SlideShowSettings
    {
        private readonly Presentation pres;
        internal SlideShowSettings(Presentation p) { pres = p; }
        public PpSlideShowType ShowType { get; set; } = PpSlideShowType.ppShowTypeSpeaker;
        public int StartingSlide { get; set; } = 1;
        public int EndingSlide { get; set; }
        public PpSlideShowRangeType RangeType { get; set; } = PpSlideShowRangeType.ppShowAll;
        public PpSlideShowAdvanceMode AdvanceMode { get; set; } = PpSlideShowAdvanceMode.ppSlideShowUseSlideTimings;
        public MsoTriState LoopUntilStopped { get; set; }
        public MsoTriState ShowWithAnimation { get; set; } = MsoTriState.msoTrue;
        public MsoTriState ShowWithNarration { get; set; } = MsoTriState.msoTrue;
        public MsoTriState ShowPresenterView { get; set; }
        public ColorFormat PointerColor { get; } = new ColorFormat();

        /// <summary>Starts the slide show (raises SlideShowBegin, then SlideShowNextSlide for the first slide).</summary>
        public SlideShowWindow Run()
        {
            var app = pres.App;
            var w = new SlideShowWindow(pres);
            app.ShowWindows.Add(w);
            int start = RangeType == PpSlideShowRangeType.ppShowSlideRange ? StartingSlide : 1;
            app.OnSlideShowBegin(w);
            if (!w.View.Ended) w.View.Enter(start);
            return w;
        }
    }
    public enum PpSlideShowRangeType { ppShowAll = 1, ppShowSlideRange = 2, ppShowNamedSlideShow = 3 }

    public class SlideShowWindows : IEnumerable
    {
        private readonly List<SlideShowWindow> list;
        internal SlideShowWindows(List<SlideShowWindow> l) { list = l; }
        public int Count => list.Count;
        [IndexerName("Item")]
        public SlideShowWindow this[int Index]
        {
            get
            {
                if (Index < 1 || Index > list.Count) throw new System.Runtime.InteropServices.COMException("SlideShowWindows.Item : Integer out of range. " + Index + " is not in the valid range of 1 to " + list.Count + ".");
                return list[Index - 1];
            }
        }
        public IEnumerator GetEnumerator() => list.ToList().GetEnumerator();
    }

    public class SlideShowWindow
    {
        internal SlideShowWindow(Presentation p) { Presentation = p; View = new SlideShowView(this); }
        public Presentation Presentation { get; }
        public SlideShowView View { get; }
        public MsoTriState IsFullScreen => MsoTriState.msoTrue;
        public MsoTriState Active => MsoTriState.msoTrue;
        public int HWND => 0;
        public float Left { get; set; }
        public float Top { get; set; }
        public float Width { get; set; } = 1024;
        public float Height { get; set; } = 768;
        public _Application Application => Presentation.App;
        public object Parent => Presentation.App;
        public void Activate() { }
    }

    /// <summary>The running show: Next/Previous/GotoSlide/Exit move through slides and their click builds,
    /// raising SlideShowOnNext, SlideShowNextBuild, SlideShowNextSlide and SlideShowEnd.</summary>
    public class SlideShowView
    {
        private readonly SlideShowWindow w;
        private int position;          // 1-based index into the presentation's slides
        private int click;             // builds done on the current slide
        private int clicks = -1;       // the current slide's builds, as the show took them at its first click
        private int lastViewed;
        internal bool Ended;
        internal SlideShowView(SlideShowWindow win) { w = win; }
        private _Application App => w.Presentation.App;
        private List<Slide> Slides => w.Presentation.Slides.List;

        public Slide Slide => position >= 1 && position <= Slides.Count ? Slides[position - 1] : null;
        public int CurrentShowPosition => position;
        public Slide LastSlideViewed => lastViewed >= 1 && lastViewed <= Slides.Count ? Slides[lastViewed - 1] : null;
        public PpSlideShowState State { get; set; } = PpSlideShowState.ppSlideShowRunning;
        public PpSlideShowAdvanceMode AdvanceMode => PpSlideShowAdvanceMode.ppSlideShowManualAdvance;
        public int PointerType { get; set; } = 1;
        public int Zoom => 100;
        public MsoTriState AcceleratorsEnabled { get; set; } = MsoTriState.msoTrue;
        public MsoTriState IsNamedShow => MsoTriState.msoFalse;
        public string SlideShowName => "";
        public float SlideElapsedTime { get; set; }
        public float PresentationElapsedTime { get; set; }
        public ColorFormat PointerColor { get; } = new ColorFormat();

        internal void Enter(int index)
        {
            while (index <= Slides.Count && Slides[index - 1].SlideShowTransition.Hidden == MsoTriState.msoTrue) index++;
            if (index > Slides.Count) { Exit(); return; }
            if (position != 0) lastViewed = position;
            position = index; click = 0; clicks = -1; SlideElapsedTime = 0;
            App.OnSlideShowNextSlide(w);
        }

        /// <summary>The next click: a build of the current slide, else the next slide; past the last slide the show ends.</summary>
        public void Next()
        {
            if (Ended) return;
            App.OnSlideShowOnNext(w);
            if (Ended) return;
            var s = Slide;
            // The show plays the builds the slide had when it was entered (effects added on entering are
            // in, an effect removed while it plays is still counted), as PowerPoint does.
            if (s != null && clicks < 0) clicks = s.TimeLine.MainSequence.ClickCount;
            if (s != null && click < clicks)
            {
                click++;
                App.OnSlideShowNextBuild(w);
                return;
            }
            int n = position + 1;
            while (n <= Slides.Count && Slides[n - 1].SlideShowTransition.Hidden == MsoTriState.msoTrue) n++;
            if (n > Slides.Count) { Exit(); return; }
            Enter(n);
        }

        public void Previous()
        {
            if (Ended) return;
            App.OnSlideShowOnPrevious(w);
            if (click > 0) { click--; return; }
            int n = position - 1;
            while (n >= 1 && Slides[n - 1].SlideShowTransition.Hidden == MsoTriState.msoTrue) n--;
            if (n < 1) return;
            Enter(n);
        }

        public void GotoSlide(int Index, MsoTriState ResetSlide = MsoTriState.msoTrue)
        {
            if (Ended) return;
            if (Index < 1 || Index > Slides.Count) throw new System.Runtime.InteropServices.COMException("SlideShowView.GotoSlide : Integer out of range.");
            if (position != 0) lastViewed = position;
            position = Index; click = 0; clicks = -1;
            App.OnSlideShowNextSlide(w);
        }
        public void First() => GotoSlide(1);
        public void Last() => GotoSlide(Slides.Count);
        public void GotoClick(int Index) { click = Math.Max(0, Index); }
        public int GetClickIndex() => click;
        public int GetClickCount() => Slide?.TimeLine.MainSequence.ClickCount ?? 0;
        public void ResetSlideTime() { SlideElapsedTime = 0; }
        public void EndNamedShow() { }
        public void DrawLine(float BeginX, float BeginY, float EndX, float EndY) { }
        public void EraseDrawing() { }

        /// <summary>Ends the show (raises SlideShowEnd).</summary>
        public void Exit()
        {
            if (Ended) return;
            Ended = true;
            State = PpSlideShowState.ppSlideShowDone;
            App.ShowWindows.Remove(w);
            App.OnSlideShowEnd(w.Presentation);
        }
    }
}

namespace Microsoft.Office.Core
{
    public enum MsoOrientation { msoOrientationMixed = -2, msoOrientationHorizontal = 1, msoOrientationVertical = 2 }
}
