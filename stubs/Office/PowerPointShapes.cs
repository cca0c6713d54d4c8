// Stand-in for the Office object model: PowerPoint's shapes and what hangs off them (Shapes, Shape,
// ShapeRange, TextFrame/TextRange with paragraphs and runs, Font, ParagraphFormat, fill/line/shadow
// formats, tables, placeholders, OLE objects holding a Graph or Excel chart, Tags, animation settings,
// TimeLine effects, slide transitions; Microsoft.Office.Interop.PowerPoint) as this project's add-in
// (014) calls them. Everything set is kept (and saved by PowerPointFile.cs); nothing is drawn.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text;
using Microsoft.Office.Core;

namespace Microsoft.Office.Interop.PowerPoint
{
    // ---- tags -----------------------------------------------------------------------------------------------

    /// <summary>Named string values on a presentation, slide or shape; names are kept upper case, a missing tag reads "".</summary>
    public class Tags : IEnumerable
    {
        internal readonly List<KeyValuePair<string, string>> List = new List<KeyValuePair<string, string>>();
        internal Action Changed;
        public int Count => List.Count;
        [IndexerName("Item")]
        public string this[string Name]
        {
            get
            {
                string n = (Name ?? "").ToUpperInvariant();
                foreach (var kv in List) if (kv.Key == n) return kv.Value;
                return "";
            }
        }
        public void Add(string Name, string Value)
        {
            string n = (Name ?? "").ToUpperInvariant();
            int i = List.FindIndex(kv => kv.Key == n);
            var item = new KeyValuePair<string, string>(n, Value ?? "");
            if (i >= 0) List[i] = item; else List.Add(item);
            Changed?.Invoke();
        }
        public void Delete(string Name)
        {
            string n = (Name ?? "").ToUpperInvariant();
            List.RemoveAll(kv => kv.Key == n);
            Changed?.Invoke();
        }
        public string Name(int Index) => List[Index - 1].Key;
        public string Value(int Index) => List[Index - 1].Value;
        public IEnumerator GetEnumerator() => List.Select(kv => kv.Key).ToList().GetEnumerator();
        internal void CopyFrom(Tags o) { List.Clear(); List.AddRange(o.List); }
    }

    // ---- shapes ------------------------------------------------------------------------------------------------

    public class Shapes : IEnumerable
    {
        internal readonly Slide Slide;
        internal readonly Master MasterOwner;
        internal readonly List<Shape> List = new List<Shape>();
        internal int NextId = 2;
        internal Shapes(Slide s, Master m) { Slide = s; MasterOwner = m; }
        public int Count => List.Count;
        public object Parent => (object)Slide ?? MasterOwner;
        public _Application Application => Slide?.Pres.App ?? _Application.Current;

        [IndexerName("Item")]
        public Shape this[object Index]
        {
            get
            {
                if (Index is string s)
                {
                    var sh = List.FirstOrDefault(x => string.Equals(x.Name, s, StringComparison.OrdinalIgnoreCase));
                    if (sh == null) throw new System.Runtime.InteropServices.COMException("Item " + s + " not found in the Shapes collection.");
                    return sh;
                }
                int i = Convert.ToInt32(Index);
                if (i < 1 || i > List.Count) throw new System.Runtime.InteropServices.COMException("Shapes.Item : Integer out of range. " + i + " is not in the valid range of 1 to " + List.Count + ".");
                return List[i - 1];
            }
        }

        internal Shape Add(Shape s, string baseName)
        {
            s.Owner = this;
            s.Id = NextId++;
            if (string.IsNullOrEmpty(s.Name)) s.Name = baseName + " " + (s.Id - 1);
            List.Add(s);
            Slide?.Pres.Dirty();
            return s;
        }

        public Shape AddShape(MsoAutoShapeType Type, float Left, float Top, float Width, float Height)
        {
            var s = new Shape(this, null, MsoShapeType.msoAutoShape) { AutoShapeType = Type, Left = Left, Top = Top, Width = Width, Height = Height };
            s.HasText = true;
            return Add(s, Type == MsoAutoShapeType.msoShapeRectangle ? "Rectangle" : Type == MsoAutoShapeType.msoShapeOval ? "Oval" : "AutoShape");
        }

        public Shape AddTextbox(MsoTextOrientation Orientation, float Left, float Top, float Width, float Height)
        {
            var s = new Shape(this, null, MsoShapeType.msoTextBox) { Left = Left, Top = Top, Width = Width, Height = Height, HasText = true };
            s.Fill.Visible = MsoTriState.msoFalse; s.Line.Visible = MsoTriState.msoFalse;
            s.TextFrame.Orientation = Orientation;
            s.TextFrame.AutoSize = PpAutoSize.ppAutoSizeShapeToFitText;
            s.TextFrame.WordWrap = MsoTriState.msoTrue;
            return Add(s, "TextBox");
        }

        public Shape AddLabel(MsoTextOrientation Orientation, float Left, float Top, float Width, float Height)
        {
            var s = AddTextbox(Orientation, Left, Top, Width, Height);
            s.TextFrame.WordWrap = MsoTriState.msoFalse;
            return s;
        }

        public Shape AddLine(float BeginX, float BeginY, float EndX, float EndY)
        {
            var s = new Shape(this, null, MsoShapeType.msoLine) { Left = Math.Min(BeginX, EndX), Top = Math.Min(BeginY, EndY), Width = Math.Abs(EndX - BeginX), Height = Math.Abs(EndY - BeginY) };
            return Add(s, "Straight Connector");
        }

        /// <summary>A picture shape; the file is kept by path (its pixel size gives the default size).</summary>
        public Shape AddPicture(string FileName, MsoTriState LinkToFile, MsoTriState SaveWithDocument, float Left, float Top, float Width = -1, float Height = -1)
        {
            string path = P.FixPath(FileName);
            if (!File.Exists(path)) throw new System.Runtime.InteropServices.COMException("Shapes.AddPicture : The specified file wasn't found.");
            float w = Width, h = Height;
            if (w < 0 || h < 0)
            {
                try { using (var img = System.Drawing.Image.FromFile(path)) { if (w < 0) w = img.Width * 72f / 96; if (h < 0) h = img.Height * 72f / 96; } }
                catch { if (w < 0) w = 100; if (h < 0) h = 100; }
            }
            var s = new Shape(this, null, MsoShapeType.msoPicture) { Left = Left, Top = Top, Width = w, Height = h };
            s.PictureFile = FileName;
            return Add(s, "Picture");
        }

        public Shape AddTable(int NumRows, int NumColumns, float Left = -1, float Top = -1, float Width = -1, float Height = -1)
        {
            float sw = Slide?.Pres.PageSetup.SlideWidth ?? 720;
            if (Width < 0) Width = sw - 100;
            if (Height < 0) Height = NumRows * 30;
            if (Left < 0) Left = (sw - Width) / 2;
            if (Top < 0) Top = 100;
            var s = new Shape(this, null, MsoShapeType.msoTable) { Left = Left, Top = Top, Width = Width, Height = Height };
            s.TableObj = new Table(s, NumRows, NumColumns);
            return Add(s, "Table");
        }

        /// <summary>An embedded object: "MSGraph.Chart" holds a Graph chart, "Excel.Chart"/"Excel.Sheet" an Excel
        /// workbook, "Word.Document" a Word document (OLEFormat.Object).</summary>
        public Shape AddOLEObject(float Left = 0, float Top = 0, float Width = -1, float Height = -1, string ClassName = "", string FileName = "",
            MsoTriState DisplayAsIcon = MsoTriState.msoFalse, string IconFileName = "", int IconIndex = 0, string IconLabel = "", MsoTriState Link = MsoTriState.msoFalse)
        {
            var s = new Shape(this, null, MsoShapeType.msoEmbeddedOLEObject) { Left = Left, Top = Top, Width = Width < 0 ? 480 : Width, Height = Height < 0 ? 360 : Height };
            s.OLE = new OLEFormat(s, ClassName, FileName);
            return Add(s, "Object");
        }

        public Shape AddChart(object Type = null, float Left = -1, float Top = -1, float Width = -1, float Height = -1)
        {
            var s = AddOLEObject(Left < 0 ? 60 : Left, Top < 0 ? 60 : Top, Width, Height, "Excel.Chart.8");
            s.Type = MsoShapeType.msoChart;
            return s;
        }

        public Shape AddPlaceholder(PpPlaceholderType Type, float Left = -1, float Top = -1, float Width = -1, float Height = -1)
        {
            var s = new Shape(this, null, MsoShapeType.msoPlaceholder) { Left = Left < 0 ? 36 : Left, Top = Top < 0 ? 21.6f : Top, Width = Width < 0 ? 648 : Width, Height = Height < 0 ? 90 : Height, HasText = true };
            s.Placeholder = new PlaceholderFormat(Type);
            return Add(s, PlaceholderName(Type));
        }

        internal static string PlaceholderName(PpPlaceholderType t)
        {
            switch (t)
            {
                case PpPlaceholderType.ppPlaceholderTitle: case PpPlaceholderType.ppPlaceholderCenterTitle: case PpPlaceholderType.ppPlaceholderVerticalTitle: return "Title";
                case PpPlaceholderType.ppPlaceholderSubtitle: return "Subtitle";
                case PpPlaceholderType.ppPlaceholderObject: return "Content Placeholder";
                case PpPlaceholderType.ppPlaceholderBitmap: case PpPlaceholderType.ppPlaceholderPicture: return "Picture Placeholder";
                default: return "Text Placeholder";
            }
        }

        /// <summary>The layout's placeholders; with missingOnly (a slide's layout changed) only those the slide
        /// lacks (a title for a title, a body for a body), each put at its place in the layout's order.</summary>
        internal void AddLayoutPlaceholders(PpSlideLayout layout, bool missingOnly = false)
        {
            float w = Slide?.Pres.PageSetup.SlideWidth ?? 720, h = Slide?.Pres.PageSetup.SlideHeight ?? 540;
            var have = missingOnly ? List.Where(x => x.Placeholder != null).ToList() : new List<Shape>();
            int at = 0;
            void Ph(PpPlaceholderType t, float l, float tp, float wd, float ht)
            {
                int i = at++;
                var m = have.FirstOrDefault(x => x.Placeholder.IsTitle == new PlaceholderFormat(t).IsTitle);
                if (m != null) { have.Remove(m); return; }
                var n = AddPlaceholder(t, l, tp, wd, ht);
                if (missingOnly) { List.Remove(n); List.Insert(Math.Min(i, List.Count), n); }
            }
            switch (layout)
            {
                case PpSlideLayout.ppLayoutBlank: break;
                case PpSlideLayout.ppLayoutTitle:
                    Ph(PpPlaceholderType.ppPlaceholderCenterTitle, 54, h * 0.31f, w - 108, 116);
                    Ph(PpPlaceholderType.ppPlaceholderSubtitle, 108, h * 0.57f, w - 216, 138); break;
                case PpSlideLayout.ppLayoutTitleOnly:
                    Ph(PpPlaceholderType.ppPlaceholderTitle, 36, 21.6f, w - 72, 90); break;
                case PpSlideLayout.ppLayoutTwoColumnText:
                    Ph(PpPlaceholderType.ppPlaceholderTitle, 36, 21.6f, w - 72, 90);
                    Ph(PpPlaceholderType.ppPlaceholderBody, 36, 126, (w - 90) / 2, h - 162);
                    Ph(PpPlaceholderType.ppPlaceholderBody, 54 + (w - 90) / 2, 126, (w - 90) / 2, h - 162); break;
                case PpSlideLayout.ppLayoutClipartAndText:
                    Ph(PpPlaceholderType.ppPlaceholderTitle, 36, 21.6f, w - 72, 90);
                    Ph(PpPlaceholderType.ppPlaceholderObject, 36, 126, (w - 90) / 2, h - 162);
                    Ph(PpPlaceholderType.ppPlaceholderBody, 54 + (w - 90) / 2, 126, (w - 90) / 2, h - 162); break;
                case PpSlideLayout.ppLayoutObject:
                    Ph(PpPlaceholderType.ppPlaceholderTitle, 36, 21.6f, w - 72, 90);
                    Ph(PpPlaceholderType.ppPlaceholderObject, 36, 126, w - 72, h - 162); break;
                default:
                    Ph(PpPlaceholderType.ppPlaceholderTitle, 36, 21.6f, w - 72, 90);
                    Ph(PpPlaceholderType.ppPlaceholderBody, 36, 126, w - 72, h - 162); break;
            }
        }

        public Placeholders Placeholders => new Placeholders(List.Where(s => s.Placeholder != null).ToList());
        public MsoTriState HasTitle => P.TS(List.Any(s => s.Placeholder != null && s.Placeholder.IsTitle));
        public Shape Title => List.FirstOrDefault(s => s.Placeholder != null && s.Placeholder.IsTitle);
        public Shape AddTitle() => Title ?? AddPlaceholder(PpPlaceholderType.ppPlaceholderTitle);

        public ShapeRange Range(object Index = null)
        {
            if (P.Missing(Index)) return new ShapeRange(List.ToList());
            if (Index is Array a) return new ShapeRange(a.Cast<object>().Select(o => this[o]).ToList());
            return new ShapeRange(new List<Shape> { this[Index] });
        }

        public void SelectAll() { Slide?.Pres.WindowList.FirstOrDefault()?.SelectShapes(List.ToList(), true); }

        /// <summary>Pastes shapes copied with Shape.Copy onto this slide.</summary>
        public ShapeRange Paste()
        {
            var res = new List<Shape>();
            foreach (var s in Clipboard.Shapes)
            {
                var c = PowerPointFile.CloneShape(s, this);
                c.Name = null;
                res.Add(Add(c, c.BaseName));
            }
            return new ShapeRange(res);
        }

        public FreeformBuilder BuildFreeform(MsoEditingType EditingType, float X1, float Y1) => new FreeformBuilder(this, X1, Y1);
        public IEnumerator GetEnumerator() => List.ToList().GetEnumerator();
    }

    public class Placeholders : IEnumerable
    {
        private readonly List<Shape> list;
        internal Placeholders(List<Shape> l) { list = l; }
        public int Count => list.Count;
        [IndexerName("Item")] public Shape this[int Index] => list[Index - 1];
        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class FreeformBuilder
    {
        private readonly Shapes shapes;
        private readonly List<float[]> pts = new List<float[]>();
        internal FreeformBuilder(Shapes s, float x, float y) { shapes = s; pts.Add(new[] { x, y }); }
        public void AddNodes(MsoSegmentType SegmentType, MsoEditingType EditingType, float X1, float Y1, float X2 = 0, float Y2 = 0, float X3 = 0, float Y3 = 0)
        {
            pts.Add(new[] { X1, Y1 });
            if (SegmentType == MsoSegmentType.msoSegmentCurve && EditingType == MsoEditingType.msoEditingCorner) { pts.Add(new[] { X2, Y2 }); pts.Add(new[] { X3, Y3 }); }
        }
        public Shape ConvertToShape()
        {
            float l = pts.Min(p => p[0]), t = pts.Min(p => p[1]), r = pts.Max(p => p[0]), b = pts.Max(p => p[1]);
            var s = new Shape(shapes, null, MsoShapeType.msoFreeform) { Left = l, Top = t, Width = r - l, Height = b - t };
            return shapes.Add(s, "Freeform");
        }
    }

    /// <summary>PowerPoint.Shape.</summary>
    public partial class Shape
    {
        internal Shapes Owner;
        internal TextBody Body;
        internal Table TableObj;
        internal OLEFormat OLE;
        internal PlaceholderFormat Placeholder;
        internal string PictureFile;
        internal List<Shape> Children;
        internal bool HasText;
        private TextFrame tf;
        private TextFrame2 tf2;

        internal Shape(Shapes owner, string name, MsoShapeType type)
        {
            Owner = owner; Name = name; Type = type;
            Tags = new Tags();
            Body = new TextBody(this);
        }

        internal Slide Slide => Owner?.Slide;
        internal string BaseName
        {
            get
            {
                switch (Type)
                {
                    case MsoShapeType.msoTextBox: return "TextBox";
                    case MsoShapeType.msoPicture: return "Picture";
                    case MsoShapeType.msoTable: return "Table";
                    case MsoShapeType.msoGroup: return "Group";
                    case MsoShapeType.msoEmbeddedOLEObject: case MsoShapeType.msoChart: return "Object";
                    case MsoShapeType.msoPlaceholder: return Shapes.PlaceholderName(Placeholder?.Type ?? PpPlaceholderType.ppPlaceholderBody);
                    default: return "Rectangle";
                }
            }
        }

        public string Name { get; set; }
        public int Id { get; internal set; }
        public MsoShapeType Type { get; internal set; }
        public MsoAutoShapeType AutoShapeType { get; set; } = MsoAutoShapeType.msoShapeRectangle;
        public float Left { get; set; }
        public float Top { get; set; }
        public float Width { get => CellSize(true, width); set => width = value; }
        public float Height { get => CellSize(false, height); set => height = value; }
        private float width, height;
        public float Rotation { get; set; }
        public MsoTriState Visible { get; set; } = MsoTriState.msoTrue;
        public MsoTriState LockAspectRatio { get; set; } = MsoTriState.msoFalse;
        public MsoTriState HorizontalFlip { get; internal set; }
        public MsoTriState VerticalFlip { get; internal set; }
        public string AlternativeText { get; set; } = "";
        public Tags Tags { get; }
        public FillFormat Fill { get; } = new FillFormat();
        public LineFormat Line { get; } = new LineFormat();
        public ShadowFormat Shadow { get; } = new ShadowFormat();
        public ThreeDFormat ThreeD { get; } = new ThreeDFormat();
        public PictureFormat PictureFormat { get; } = new PictureFormat();
        public AnimationSettings AnimationSettings => anim ?? (anim = new AnimationSettings(this));
        private AnimationSettings anim;
        public ActionSettings ActionSettings { get; } = new ActionSettings();
        public TextEffectFormat TextEffect { get; } = new TextEffectFormat();
        public Adjustments Adjustments { get; } = new Adjustments();
        public MsoTriState HasTextFrame => P.TS(HasText);
        public TextFrame TextFrame
        {
            get
            {
                if (!HasText) throw new System.Runtime.InteropServices.COMException("Shape.TextFrame : This type of shape cannot have a TextRange.");
                return tf ?? (tf = new TextFrame(Body));
            }
        }
        public TextFrame2 TextFrame2 => tf2 ?? (tf2 = new TextFrame2(Body));
        public MsoTriState HasTable => P.TS(TableObj != null);
        public Table Table
        {
            get
            {
                if (TableObj == null) throw new System.Runtime.InteropServices.COMException("Shape.Table : This member can only be accessed for a table shape.");
                return TableObj;
            }
        }
        public MsoTriState HasChart => P.TS(OLE != null && OLE.IsChart);
        public OLEFormat OLEFormat
        {
            get
            {
                if (OLE == null) throw new System.Runtime.InteropServices.COMException("Shape.OLEFormat : This member can only be accessed for an OLE object.");
                return OLE;
            }
        }
        public PlaceholderFormat PlaceholderFormat
        {
            get
            {
                if (Placeholder == null) throw new System.Runtime.InteropServices.COMException("Shape.PlaceholderFormat : This property applies only to placeholders.");
                return Placeholder;
            }
        }
        public GroupShapes GroupItems => new GroupShapes(Children ?? new List<Shape>());
        public int ZOrderPosition => Owner == null ? 0 : Owner.List.IndexOf(this) + 1;
        public object Parent => Owner?.Parent;
        public _Application Application => Owner?.Application;
        public MsoTriState Connector => P.TS(Type == MsoShapeType.msoLine);
        public MsoTriState HasDiagram => MsoTriState.msoFalse;
        public MsoTriState HasSmartArt => MsoTriState.msoFalse;
        public string LinkFormat => PictureFile;

        public void ZOrder(MsoZOrderCmd ZOrderCmd)
        {
            if (Owner == null) return;
            var l = Owner.List; int i = l.IndexOf(this); l.RemoveAt(i);
            switch (ZOrderCmd)
            {
                case MsoZOrderCmd.msoBringToFront: case MsoZOrderCmd.msoBringInFrontOfText: l.Add(this); break;
                case MsoZOrderCmd.msoSendToBack: case MsoZOrderCmd.msoSendBehindText: l.Insert(0, this); break;
                case MsoZOrderCmd.msoBringForward: l.Insert(Math.Min(i + 1, l.Count), this); break;
                default: l.Insert(Math.Max(i - 1, 0), this); break;
            }
        }

        public void Delete()
        {
            if (Owner == null) return;
            Owner.List.Remove(this);
            Slide?.TimeLine.MainSequence.RemoveFor(this);
            Slide?.Pres.Dirty();
        }

        /// <summary>Selects the shape in the window (raises WindowSelectionChange).</summary>
        public void Select(MsoTriState Replace = MsoTriState.msoTrue)
        {
            Slide?.Pres.WindowList.FirstOrDefault()?.SelectShapes(new List<Shape> { this }, P.B(Replace));
        }

        public void Copy() { Clipboard.Shapes = new List<Shape> { PowerPointFile.CloneShape(this, null) }; Clipboard.Slides = new List<Slide>(); }
        public void Cut() { Copy(); Delete(); }
        public ShapeRange Duplicate()
        {
            var c = PowerPointFile.CloneShape(this, Owner);
            c.Name = null; c.Left += 10; c.Top += 10;
            return new ShapeRange(new List<Shape> { Owner.Add(c, BaseName) });
        }
        public void Flip(MsoFlipCmd FlipCmd)
        {
            if (FlipCmd == MsoFlipCmd.msoFlipHorizontal) HorizontalFlip = P.TS(!P.B(HorizontalFlip)); else VerticalFlip = P.TS(!P.B(VerticalFlip));
        }
        public void IncrementLeft(float Increment) { Left += Increment; }
        public void IncrementTop(float Increment) { Top += Increment; }
        public void IncrementRotation(float Increment) { Rotation += Increment; }
        public void ScaleHeight(float Factor, MsoTriState RelativeToOriginalSize, MsoScaleFrom fScale = MsoScaleFrom.msoScaleFromTopLeft) { Height *= Factor; }
        public void ScaleWidth(float Factor, MsoTriState RelativeToOriginalSize, MsoScaleFrom fScale = MsoScaleFrom.msoScaleFromTopLeft) { Width *= Factor; }
        public void PickUp() { }
        public void Apply() { }
        /// <summary>Ungroups a group: its shapes go back on the slide.</summary>
        public ShapeRange Ungroup()
        {
            var kids = Children ?? new List<Shape>();
            int at = Owner.List.IndexOf(this);
            Owner.List.Remove(this);
            foreach (var k in kids) { k.Owner = Owner; Owner.List.Insert(Math.Max(0, at++), k); }
            return new ShapeRange(kids.ToList());
        }
    }

    public class GroupShapes : IEnumerable
    {
        private readonly List<Shape> list;
        internal GroupShapes(List<Shape> l) { list = l; }
        public int Count => list.Count;
        [IndexerName("Item")]
        public Shape this[object Index] => Index is string s ? list.First(x => x.Name == s) : list[Convert.ToInt32(Index) - 1];
        public IEnumerator GetEnumerator() => list.ToList().GetEnumerator();
    }

    /// <summary>A set of shapes; the single-shape members act on the first, setters on all.</summary>
    public class ShapeRange : IEnumerable
    {
        internal readonly List<Shape> List;
        internal ShapeRange(List<Shape> l) { List = l; }
        private Shape First
        {
            get
            {
                if (List.Count == 0) throw new System.Runtime.InteropServices.COMException("ShapeRange (unknown member) : Invalid request.");
                return List[0];
            }
        }
        public int Count => List.Count;
        [IndexerName("Item")]
        public Shape this[object Index] => Index is string s ? List.First(x => x.Name == s) : List[Convert.ToInt32(Index) - 1];
        public string Name { get => First.Name; set => First.Name = value; }
        public int Id => First.Id;
        public MsoShapeType Type => First.Type;
        public MsoAutoShapeType AutoShapeType { get => First.AutoShapeType; set { foreach (var s in List) s.AutoShapeType = value; } }
        public float Left { get => First.Left; set { foreach (var s in List) s.Left = value; } }
        public float Top { get => First.Top; set { foreach (var s in List) s.Top = value; } }
        public float Width { get => First.Width; set { foreach (var s in List) s.Width = value; } }
        public float Height { get => First.Height; set { foreach (var s in List) s.Height = value; } }
        public float Rotation { get => First.Rotation; set { foreach (var s in List) s.Rotation = value; } }
        public MsoTriState Visible { get => First.Visible; set { foreach (var s in List) s.Visible = value; } }
        public MsoTriState LockAspectRatio { get => First.LockAspectRatio; set { foreach (var s in List) s.LockAspectRatio = value; } }
        public Tags Tags => First.Tags;
        public FillFormat Fill => First.Fill;
        public LineFormat Line => First.Line;
        public ShadowFormat Shadow => First.Shadow;
        public ThreeDFormat ThreeD => First.ThreeD;
        public TextFrame TextFrame => First.TextFrame;
        public TextFrame2 TextFrame2 => First.TextFrame2;
        public Adjustments Adjustments => First.Adjustments;
        public MsoTriState HasTextFrame => First.HasTextFrame;
        public MsoTriState HasTable => First.HasTable;
        public Table Table => First.Table;
        public OLEFormat OLEFormat => First.OLEFormat;
        public PlaceholderFormat PlaceholderFormat => First.PlaceholderFormat;
        public AnimationSettings AnimationSettings => First.AnimationSettings;
        public ActionSettings ActionSettings => First.ActionSettings;
        public PictureFormat PictureFormat => First.PictureFormat;
        public GroupShapes GroupItems => First.GroupItems;
        public int ZOrderPosition => First.ZOrderPosition;
        public object Parent => First.Parent;
        public void ZOrder(MsoZOrderCmd ZOrderCmd) { foreach (var s in List) s.ZOrder(ZOrderCmd); }
        public void Delete() { foreach (var s in List.ToArray()) s.Delete(); }
        public void Select(MsoTriState Replace = MsoTriState.msoTrue) { First.Slide?.Pres.WindowList.FirstOrDefault()?.SelectShapes(List.ToList(), P.B(Replace)); }
        public void Copy() { Clipboard.Shapes = List.Select(s => PowerPointFile.CloneShape(s, null)).ToList(); Clipboard.Slides = new List<Slide>(); }
        public void Cut() { Copy(); Delete(); }
        public ShapeRange Duplicate() => new ShapeRange(List.SelectMany(s => s.Duplicate().List).ToList());
        public void Flip(MsoFlipCmd FlipCmd) { foreach (var s in List) s.Flip(FlipCmd); }
        public void IncrementLeft(float Increment) { foreach (var s in List) s.Left += Increment; }
        public void IncrementTop(float Increment) { foreach (var s in List) s.Top += Increment; }
        public void ScaleHeight(float Factor, MsoTriState RelativeToOriginalSize, MsoScaleFrom fScale = MsoScaleFrom.msoScaleFromTopLeft) { foreach (var s in List) s.Height *= Factor; }
        public void ScaleWidth(float Factor, MsoTriState RelativeToOriginalSize, MsoScaleFrom fScale = MsoScaleFrom.msoScaleFromTopLeft) { foreach (var s in List) s.Width *= Factor; }
        public void Align(MsoAlignCmd AlignCmd, MsoTriState RelativeTo) { }
        public void Distribute(MsoDistributeCmd DistributeCmd, MsoTriState RelativeTo) { }

        /// <summary>Groups the shapes into one group shape on their slide.</summary>
        public Shape Group()
        {
            var owner = First.Owner;
            float l = List.Min(s => s.Left), t = List.Min(s => s.Top), r = List.Max(s => s.Left + s.Width), b = List.Max(s => s.Top + s.Height);
            int at = List.Min(s => owner.List.IndexOf(s));
            foreach (var s in List) owner.List.Remove(s);
            var g = new Shape(owner, null, MsoShapeType.msoGroup) { Left = l, Top = t, Width = r - l, Height = b - t, Children = List.ToList() };
            owner.Add(g, "Group");
            owner.List.Remove(g);
            owner.List.Insert(Math.Min(at, owner.List.Count), g);
            return g;
        }
        public Shape Regroup() => Group();
        public ShapeRange Ungroup() => new ShapeRange(List.SelectMany(s => s.Ungroup().List).ToList());
        public IEnumerator GetEnumerator() => List.ToList().GetEnumerator();
    }

    public class PlaceholderFormat
    {
        internal PlaceholderFormat(PpPlaceholderType t) { Type = t; }
        public PpPlaceholderType Type { get; internal set; }
        internal bool IsTitle => Type == PpPlaceholderType.ppPlaceholderTitle || Type == PpPlaceholderType.ppPlaceholderCenterTitle || Type == PpPlaceholderType.ppPlaceholderVerticalTitle;
        public MsoShapeType ContainedType => MsoShapeType.msoAutoShape;
        public string Name => Shapes.PlaceholderName(Type);
    }

    public class Adjustments
    {
        private readonly Dictionary<int, float> v = new Dictionary<int, float>();
        public int Count => v.Count;
        [IndexerName("Item")] public float this[int Index] { get => v.TryGetValue(Index, out var f) ? f : 0; set => v[Index] = value; }
    }

    public class TextEffectFormat
    {
        public string Text { get; set; } = "";
        public string FontName { get; set; } = "Arial";
        public float FontSize { get; set; } = 36;
        public MsoTriState FontBold { get; set; }
        public MsoTriState FontItalic { get; set; }
        public MsoTextEffectAlignment Alignment { get; set; } = MsoTextEffectAlignment.msoTextEffectAlignmentCentered;
    }

    // ---- OLE objects (charts) ---------------------------------------------------------------------------

    /// <summary>The embedded object of an OLE shape: a Graph chart, an Excel workbook or a Word document.</summary>
    public class OLEFormat
    {
        private readonly Shape shape;
        private object obj;
        internal OLEFormat(Shape s, string progId, string fileName)
        {
            shape = s; ProgID = progId ?? ""; FileName = fileName ?? "";
        }
        public string ProgID { get; internal set; }
        internal string FileName;
        internal bool IsGraph => ProgID.StartsWith("MSGraph", StringComparison.OrdinalIgnoreCase);
        internal bool IsExcel => ProgID.StartsWith("Excel", StringComparison.OrdinalIgnoreCase);
        internal bool IsWord => ProgID.StartsWith("Word", StringComparison.OrdinalIgnoreCase);
        internal bool IsChart => IsGraph || ProgID.StartsWith("Excel.Chart", StringComparison.OrdinalIgnoreCase);
        internal object Loaded { get => obj; set => obj = value; }

        /// <summary>The object: Graph.Chart for MSGraph.Chart, Excel.Workbook (with an active chart for Excel.Chart),
        /// Word.Document for Word.Document; made on first use.</summary>
        public object Object
        {
            get
            {
                if (obj != null) return obj;
                if (IsGraph) obj = new Graph.Chart();
                else if (IsExcel) obj = ExcelEmbedding.NewWorkbook(ProgID.StartsWith("Excel.Chart", StringComparison.OrdinalIgnoreCase), FileName);
                else if (IsWord) obj = new Word.Application().Documents.Add();
                return obj;
            }
        }
        public string ClassType => ProgID;
        public MsoTriState FollowColors { get; set; }
        public ObjectVerbs ObjectVerbs => new ObjectVerbs();
        public void DoVerb(int Index = 0) { }
        public void Activate() { }
    }

    public class ObjectVerbs : IEnumerable
    {
        public int Count => 2;
        [IndexerName("Item")] public string this[int Index] => Index == 1 ? "Edit" : "Open";
        public IEnumerator GetEnumerator() => new[] { "Edit", "Open" }.GetEnumerator();
    }

    internal static class ExcelEmbedding
    {
        /// <summary>An embedded Excel workbook: Sheet1 with sample data, and for a chart object an active chart over it.</summary>
        internal static Excel.Workbook NewWorkbook(bool chart, string file)
        {
            var app = new Excel.Application();
            if (!string.IsNullOrEmpty(file) && File.Exists(P.FixPath(file))) return app.Workbooks.Open(file);
            var wb = app.Workbooks.Add(null);
            while (wb.Sheets.Count > 1) wb.Sheets[wb.Sheets.Count].Delete();
            var ws = wb.Sheets[1];
            if (chart)
            {
                string[] cats = { "Category 1", "Category 2", "Category 3", "Category 4" };
                double[,] vals = { { 4.3, 2.4, 2 }, { 2.5, 4.4, 2 }, { 3.5, 1.8, 3 }, { 4.5, 2.8, 5 } };
                for (int c = 0; c < 3; c++) ws.Cells[1, c + 2] = "Series " + (c + 1);
                for (int r = 0; r < 4; r++) { ws.Cells[r + 2, 1] = cats[r]; for (int c = 0; c < 3; c++) ws.Cells[r + 2, c + 2] = vals[r, c]; }
                var co = new Excel.ChartObject(ws) { Name = "Chart 1", Width = 480, Height = 288 };
                co.Chart.SetSourceData(ws.Range("A1:D5", null), Excel.XlRowCol.xlColumns);
                wb.EmbeddedChart = co;
                wb.ActiveChart = co.Chart;
            }
            return wb;
        }
    }

    // ---- text ---------------------------------------------------------------------------------------------------

    internal class FontData
    {
        public string Name = "Arial";
        public float Size = 18;
        public int Bold, Italic, Underline, Shadow, Emboss, Superscript, Subscript;
        public float BaselineOffset;
        public int Rgb;
        public int SchemeColor = (int)PpColorSchemeIndex.ppForeground;
        public bool ColorIsRgb;
        public FontData Clone() => (FontData)MemberwiseClone();
    }

    internal class ParaData
    {
        public int Alignment = (int)PpParagraphAlignment.ppAlignLeft;
        public int BulletVisible, BulletType = (int)PpBulletType.ppBulletNone, BulletStyle = (int)PpNumberedBulletStyle.ppBulletArabicPeriod, BulletChar = 8226, BulletStart = 1;
        public float BulletRelativeSize = 1;
        public float SpaceBefore, SpaceAfter, SpaceWithin = 1;
        public int LineRuleBefore = -1, LineRuleAfter = -1, LineRuleWithin = -1;
        public int IndentLevel = 1;
        public int TextDirection = (int)PpDirection.ppDirectionLeftToRight;
        public ParaData Clone() => (ParaData)MemberwiseClone();
    }

    internal class Para
    {
        public string Text = "";
        public FontData Font = new FontData();
        public ParaData Format = new ParaData();
        public Para Clone() => new Para { Text = Text, Font = Font.Clone(), Format = Format.Clone() };
    }

    /// <summary>The text of a shape: paragraphs (separated by CR), each with its font and paragraph format.</summary>
    internal class TextBody
    {
        internal readonly Shape Owner;
        internal List<Para> Paras = new List<Para> { new Para() };
        internal TextBody(Shape owner) { Owner = owner; }
        internal string Text => string.Join("\r", Paras.Select(p => p.Text));
        internal void Touch() { Owner?.Slide?.Pres.Dirty(); }

        /// <summary>Paragraph index (0-based) holding 0-based character position pos, and the paragraph's start.</summary>
        internal int ParaAt(int pos, out int paraStart)
        {
            int start = 0;
            for (int i = 0; i < Paras.Count; i++)
            {
                int end = start + Paras[i].Text.Length;
                if (pos <= end || i == Paras.Count - 1) { paraStart = start; return i; }
                start = end + 1;
            }
            paraStart = 0; return 0;
        }

        internal int ParaStart(int index)
        {
            int s = 0;
            for (int i = 0; i < index; i++) s += Paras[i].Text.Length + 1;
            return s;
        }

        /// <summary>Replaces characters [start, start+length) (0-based) by text; new paragraphs take the format of the one they start in.</summary>
        internal void Replace(int start, int length, string text)
        {
            text = (text ?? "").Replace("\r\n", "\r").Replace('\n', '\r');
            string all = Text;
            start = Math.Max(0, Math.Min(start, all.Length));
            length = Math.Max(0, Math.Min(length, all.Length - start));
            int first = ParaAt(start, out _);
            int last = ParaAt(start + length, out _);
            string newAll = all.Substring(0, start) + text + all.Substring(start + length);
            var parts = newAll.Split('\r');
            var old = Paras;
            var res = new List<Para>();
            int added = parts.Length - old.Count;
            for (int i = 0; i < parts.Length; i++)
            {
                Para src;
                if (i <= first) src = old[Math.Min(i, old.Count - 1)];
                else if (i - added > last && i - added < old.Count) src = old[i - added];
                else src = old[first];
                res.Add(new Para { Text = parts[i], Font = src.Font.Clone(), Format = src.Format.Clone() });
            }
            Paras = res;
            Touch();
        }

        internal IEnumerable<Para> ParasIn(int start, int length)
        {
            int a = ParaAt(start, out _), b = ParaAt(start + Math.Max(0, length - 1), out _);
            if (length <= 0) b = a;
            for (int i = a; i <= b; i++) yield return Paras[i];
        }
    }

    internal enum TextUnit { None, Paragraphs, Runs, Characters, Words, Lines, Sentences }

    public class TextFrame
    {
        internal readonly TextBody Body;
        internal TextFrame(TextBody b) { Body = b ?? new TextBody(null); }
        public TextRange TextRange => new TextRange(Body, 0, Body.Text.Length);
        public MsoTriState HasText => P.TS(Body.Text.Length > 0);
        public PpAutoSize AutoSize { get; set; } = PpAutoSize.ppAutoSizeNone;
        public MsoTriState WordWrap { get; set; } = MsoTriState.msoTrue;
        public float MarginLeft { get; set; } = 7.2f;
        public float MarginRight { get; set; } = 7.2f;
        public float MarginTop { get; set; } = 3.6f;
        public float MarginBottom { get; set; } = 3.6f;
        public MsoVerticalAnchor VerticalAnchor { get; set; } = MsoVerticalAnchor.msoAnchorTop;
        public MsoHorizontalAnchor HorizontalAnchor { get; set; } = MsoHorizontalAnchor.msoAnchorNone;
        public MsoTextOrientation Orientation { get; set; } = MsoTextOrientation.msoTextOrientationHorizontal;
        public Ruler Ruler { get; } = new Ruler();
        public object Parent => Body.Owner;
        public void DeleteText() { Body.Replace(0, Body.Text.Length, ""); }
    }

    public class Ruler
    {
        public RulerLevels Levels { get; } = new RulerLevels();
        public TabStops TabStops { get; } = new TabStops();
    }
    public class RulerLevels
    {
        private readonly RulerLevel[] l = Enumerable.Range(0, 5).Select(i => new RulerLevel()).ToArray();
        public int Count => 5;
        [IndexerName("Item")] public RulerLevel this[int Index] => l[Index - 1];
    }
    public class RulerLevel
    {
        public float FirstMargin { get; set; }
        public float LeftMargin { get; set; }
    }
    public class TabStops : IEnumerable
    {
        private readonly List<float> l = new List<float>();
        public int Count => l.Count;
        public void Add(int Type, float Position) { l.Add(Position); }
        public IEnumerator GetEnumerator() => l.GetEnumerator();
    }

    /// <summary>Characters [Start, Start+Length) of a shape's text; Paragraphs/Runs/Characters/Words/Lines give parts of it.</summary>
    public class TextRange : IEnumerable
    {
        internal readonly TextBody Body;
        internal readonly int S, L;              // 0-based start, length
        internal readonly TextUnit Unit;
        internal TextRange(TextBody b, int start, int length, TextUnit unit = TextUnit.None) { Body = b; S = start; L = Math.Max(0, length); Unit = unit; }

        public string Text
        {
            get { string a = Body.Text; int s = Math.Min(S, a.Length); return a.Substring(s, Math.Min(L, a.Length - s)); }
            set
            {
                string cur = Text;
                string v = (value ?? "").Replace("\r\n", "\r").Replace('\n', '\r');
                // A whole paragraph (with its mark) keeps its mark when given text without one.
                if (cur.EndsWith("\r") && !v.EndsWith("\r")) v += "\r";
                Body.Replace(S, L, v);
            }
        }
        public int Start => S + 1;
        public int Length => L;
        public int Count
        {
            get
            {
                switch (Unit)
                {
                    case TextUnit.Paragraphs: case TextUnit.Runs: case TextUnit.Lines: return Body.ParasIn(S, L).Count();
                    case TextUnit.Characters: return L;
                    case TextUnit.Words: return Words().Count;
                    default: return 1;
                }
            }
        }
        public Font Font => new Font(this);
        public ParagraphFormat ParagraphFormat => new ParagraphFormat(this);
        public object Parent => Body.Owner?.TextFrame;
        public float BoundLeft => (Body.Owner?.Left ?? 0) + 7.2f;
        public float BoundTop => (Body.Owner?.Top ?? 0) + 3.6f + Body.ParaAt(S, out _) * LineHeight;
        public float BoundWidth => Math.Min(Body.Owner?.Width ?? 100, Text.Length * (Body.Paras[0].Font.Size * 0.5f));
        public float BoundHeight => Math.Max(1, Body.ParasIn(S, L).Count()) * LineHeight;
        private float LineHeight => Body.Paras[Body.ParaAt(S, out _)].Font.Size * 1.2f;
        public int IndentLevel
        {
            get => Body.Paras[Body.ParaAt(S, out _)].Format.IndentLevel;
            set { foreach (var p in Body.ParasIn(S, L)) p.Format.IndentLevel = value; Body.Touch(); }
        }
        public int LanguageID { get; set; } = 1033;
        public ActionSettings ActionSettings { get; } = new ActionSettings();

        /// <summary>Paragraphs(Start, Length): whole paragraphs, each with its paragraph mark (not the last).</summary>
        public TextRange Paragraphs(int Start = -1, int Length = -1)
        {
            int first = Body.ParaAt(S, out _), last = Body.ParaAt(S + Math.Max(0, L - 1), out _);
            if (L == 0) last = first;
            int from = Start < 0 ? first : first + Start - 1;
            int to = Start < 0 ? last : Math.Min(last, from + (Length < 0 ? 1 : Length) - 1);
            if (from > last || from < first || from >= Body.Paras.Count) return new TextRange(Body, Body.Text.Length, 0, TextUnit.Paragraphs);
            int s = Body.ParaStart(from);
            int e = Body.ParaStart(to) + Body.Paras[to].Text.Length + (to < Body.Paras.Count - 1 ? 1 : 0);
            return new TextRange(Body, s, e - s, TextUnit.Paragraphs);
        }

        /// <summary>Runs(Start, Length): the paragraphs' text without their marks (one run per paragraph).</summary>
        public TextRange Runs(int Start = -1, int Length = -1)
        {
            if (Start < 0) return new TextRange(Body, S, L, TextUnit.Runs);
            var p = Paragraphs(Start, Length);
            int len = p.L;
            if (p.Text.EndsWith("\r")) len--;
            return new TextRange(Body, p.S, len, TextUnit.Runs);
        }

        public TextRange Lines(int Start = -1, int Length = -1)
        {
            var p = Paragraphs(Start, Length);
            return new TextRange(Body, p.S, p.L, TextUnit.Lines);
        }

        public TextRange Characters(int Start = -1, int Length = -1)
        {
            if (Start < 0) return new TextRange(Body, S, L, TextUnit.Characters);
            int s = S + Start - 1;
            int len = Length < 0 ? 1 : Length;
            len = Math.Max(0, Math.Min(len, S + L - s));
            return new TextRange(Body, s, len, TextUnit.Characters);
        }

        private List<int[]> Words()
        {
            var res = new List<int[]>();
            string t = Text; int i = 0;
            while (i < t.Length)
            {
                while (i < t.Length && char.IsWhiteSpace(t[i])) i++;
                int b = i;
                while (i < t.Length && !char.IsWhiteSpace(t[i])) i++;
                while (i < t.Length && t[i] == ' ') i++;
                if (i > b) res.Add(new[] { b, i - b });
            }
            return res;
        }
        public TextRange Words(int Start = -1, int Length = -1)
        {
            if (Start < 0) return new TextRange(Body, S, L, TextUnit.Words);
            var w = Words();
            if (Start > w.Count) return new TextRange(Body, S + L, 0, TextUnit.Words);
            int last = Math.Min(w.Count, Start + (Length < 0 ? 1 : Length) - 1);
            int s = w[Start - 1][0], e = w[last - 1][0] + w[last - 1][1];
            return new TextRange(Body, S + s, e - s, TextUnit.Words);
        }
        public TextRange Sentences(int Start = -1, int Length = -1) => Paragraphs(Start, Length);

        public TextRange InsertAfter(string NewText = "")
        {
            string v = (NewText ?? "").Replace("\r\n", "\r").Replace('\n', '\r');
            Body.Replace(S + L, 0, v);
            return new TextRange(Body, S + L, v.Length);
        }
        public TextRange InsertBefore(string NewText = "")
        {
            string v = (NewText ?? "").Replace("\r\n", "\r").Replace('\n', '\r');
            Body.Replace(S, 0, v);
            return new TextRange(Body, S, v.Length);
        }
        public void Delete() { Body.Replace(S, L, ""); }
        public TextRange Find(string FindWhat, int After = 0, MsoTriState MatchCase = MsoTriState.msoFalse, MsoTriState WholeWords = MsoTriState.msoFalse)
        {
            int i = Text.IndexOf(FindWhat, After, P.B(MatchCase) ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase);
            return i < 0 ? null : new TextRange(Body, S + i, FindWhat.Length);
        }
        public TextRange Replace(string FindWhat, string ReplaceWhat, int After = 0, MsoTriState MatchCase = MsoTriState.msoFalse, MsoTriState WholeWords = MsoTriState.msoFalse)
        {
            var f = Find(FindWhat, After, MatchCase, WholeWords);
            if (f == null) return null;
            Body.Replace(f.S, f.L, ReplaceWhat);
            return new TextRange(Body, f.S, (ReplaceWhat ?? "").Length);
        }
        public TextRange TrimText()
        {
            string t = Text; int a = 0, b = t.Length;
            while (a < b && char.IsWhiteSpace(t[a])) a++;
            while (b > a && char.IsWhiteSpace(t[b - 1])) b--;
            return new TextRange(Body, S + a, b - a);
        }
        public void ChangeCase(PpChangeCase Type)
        {
            string t = Text;
            Body.Replace(S, L, Type == PpChangeCase.ppCaseUpper ? t.ToUpper() : Type == PpChangeCase.ppCaseLower ? t.ToLower() : t);
        }
        public void Select()
        {
            var w = Body.Owner?.Slide?.Pres.WindowList.FirstOrDefault();
            w?.SelectText(this);
        }
        public void Copy() { _Application.InternalTextClipboard = Text; }
        public void Cut() { Copy(); Delete(); }
        public TextRange Paste() { string t = _Application.InternalTextClipboard ?? ""; Body.Replace(S, L, t); return new TextRange(Body, S, t.Length); }
        public TextRange PasteSpecial(object DataType = null, MsoTriState DisplayAsIcon = MsoTriState.msoFalse, string IconFileName = "", int IconIndex = 0, string IconLabel = "", MsoTriState Link = MsoTriState.msoFalse) => Paste();
        public void RtlRun() { }
        public void LtrRun() { }
        public IEnumerator GetEnumerator()
        {
            int n = Count;
            for (int i = 1; i <= n; i++)
                yield return Unit == TextUnit.Characters ? Characters(i, 1) : Unit == TextUnit.Words ? Words(i, 1) : Unit == TextUnit.Runs ? Runs(i, 1) : Paragraphs(i, 1);
        }
    }
    public enum PpChangeCase { ppCaseSentence = 1, ppCaseLower = 2, ppCaseUpper = 3, ppCaseTitle = 4, ppCaseToggle = 5 }

    public partial class _Application { internal static string InternalTextClipboard; }

    /// <summary>The font of a text range (kept per paragraph) or of a table/style without text.</summary>
    public class Font
    {
        private readonly TextRange r;
        private readonly FontData own;
        internal Font(TextRange range) { r = range; if (r == null) own = new FontData(); }
        private FontData Get => r == null ? own : r.Body.Paras[r.Body.ParaAt(r.S, out _)].Font;
        private void Set(Action<FontData> a)
        {
            if (r == null) { a(own); return; }
            foreach (var p in r.Body.ParasIn(r.S, r.L)) a(p.Font);
            r.Body.Touch();
        }
        public string Name { get => Get.Name; set => Set(f => f.Name = value); }
        public string NameAscii { get => Get.Name; set => Set(f => f.Name = value); }
        public string NameFarEast { get => Get.Name; set { } }
        public string NameComplexScript { get => Get.Name; set { } }
        public string NameOther { get => Get.Name; set { } }
        public float Size { get => Get.Size; set => Set(f => f.Size = value); }
        public MsoTriState Bold { get => (MsoTriState)Get.Bold; set => Set(f => f.Bold = P.B(value) ? -1 : 0); }
        public MsoTriState Italic { get => (MsoTriState)Get.Italic; set => Set(f => f.Italic = P.B(value) ? -1 : 0); }
        public MsoTriState Underline { get => (MsoTriState)Get.Underline; set => Set(f => f.Underline = P.B(value) ? -1 : 0); }
        public MsoTriState Shadow { get => (MsoTriState)Get.Shadow; set => Set(f => f.Shadow = P.B(value) ? -1 : 0); }
        public MsoTriState Emboss { get => (MsoTriState)Get.Emboss; set => Set(f => f.Emboss = P.B(value) ? -1 : 0); }
        public MsoTriState Superscript { get => (MsoTriState)Get.Superscript; set => Set(f => f.Superscript = P.B(value) ? -1 : 0); }
        public MsoTriState Subscript { get => (MsoTriState)Get.Subscript; set => Set(f => f.Subscript = P.B(value) ? -1 : 0); }
        public float BaselineOffset { get => Get.BaselineOffset; set => Set(f => f.BaselineOffset = value); }
        public MsoTriState AutoRotateNumbers { get; set; }
        public MsoTriState Embeddable => MsoTriState.msoTrue;
        public MsoTriState Embedded => MsoTriState.msoFalse;
        public ColorFormat Color => new ColorFormat(() => Get.ColorIsRgb ? Get.Rgb : SchemeRgb(Get.SchemeColor), v => Set(f => { f.Rgb = v; f.ColorIsRgb = true; }),
            () => Get.ColorIsRgb ? 0 : Get.SchemeColor, v => Set(f => { f.SchemeColor = v; f.ColorIsRgb = false; }));
        private int SchemeRgb(int idx) => r?.Body.Owner?.Slide?.ColorScheme.RgbOf(idx) ?? 0;
    }

    public class ParagraphFormat
    {
        private readonly TextRange r;
        private readonly ParaData own;
        internal ParagraphFormat(TextRange range) { r = range; if (r == null) own = new ParaData(); }
        internal ParaData Get => r == null ? own : r.Body.Paras[r.Body.ParaAt(r.S, out _)].Format;
        internal void Set(Action<ParaData> a)
        {
            if (r == null) { a(own); return; }
            foreach (var p in r.Body.ParasIn(r.S, r.L)) a(p.Format);
            r.Body.Touch();
        }
        public PpParagraphAlignment Alignment { get => (PpParagraphAlignment)Get.Alignment; set => Set(p => p.Alignment = (int)value); }
        public BulletFormat Bullet => new BulletFormat(this);
        public float SpaceBefore { get => Get.SpaceBefore; set => Set(p => p.SpaceBefore = value); }
        public float SpaceAfter { get => Get.SpaceAfter; set => Set(p => p.SpaceAfter = value); }
        public float SpaceWithin { get => Get.SpaceWithin; set => Set(p => p.SpaceWithin = value); }
        public MsoTriState LineRuleBefore { get => (MsoTriState)Get.LineRuleBefore; set => Set(p => p.LineRuleBefore = P.B(value) ? -1 : 0); }
        public MsoTriState LineRuleAfter { get => (MsoTriState)Get.LineRuleAfter; set => Set(p => p.LineRuleAfter = P.B(value) ? -1 : 0); }
        public MsoTriState LineRuleWithin { get => (MsoTriState)Get.LineRuleWithin; set => Set(p => p.LineRuleWithin = P.B(value) ? -1 : 0); }
        public PpDirection TextDirection { get => (PpDirection)Get.TextDirection; set => Set(p => p.TextDirection = (int)value); }
        public int BaseLineAlignment { get; set; } = 1;
        public MsoTriState WordWrap { get; set; } = MsoTriState.msoTrue;
        public MsoTriState FarEastLineBreakControl { get; set; }
        public MsoTriState HangingPunctuation { get; set; }
    }

    public class BulletFormat
    {
        private readonly ParagraphFormat pf;
        internal BulletFormat(ParagraphFormat p) { pf = p; }
        public MsoTriState Visible
        {
            get => (MsoTriState)pf.Get.BulletVisible;
            set => pf.Set(p => { p.BulletVisible = P.B(value) ? -1 : 0; if (P.B(value) && p.BulletType == 0) p.BulletType = 1; if (!P.B(value)) p.BulletType = 0; });
        }
        public PpBulletType Type { get => (PpBulletType)pf.Get.BulletType; set => pf.Set(p => { p.BulletType = (int)value; p.BulletVisible = value == PpBulletType.ppBulletNone ? 0 : -1; }); }
        public PpNumberedBulletStyle Style { get => (PpNumberedBulletStyle)pf.Get.BulletStyle; set => pf.Set(p => p.BulletStyle = (int)value); }
        public int Character { get => pf.Get.BulletChar; set => pf.Set(p => p.BulletChar = value); }
        public int StartValue { get => pf.Get.BulletStart; set => pf.Set(p => p.BulletStart = value); }
        public float RelativeSize { get => pf.Get.BulletRelativeSize; set => pf.Set(p => p.BulletRelativeSize = value); }
        public int Number => pf.Get.BulletStart;
        public MsoTriState UseTextColor { get; set; } = MsoTriState.msoTrue;
        public MsoTriState UseTextFont { get; set; } = MsoTriState.msoTrue;
        public Font Font { get; } = new Font(null);
        public void Picture(string Picture) { pf.Set(p => p.BulletType = (int)PpBulletType.ppBulletPicture); }
    }

    /// <summary>A colour: RGB (Office's BGR number) or a scheme colour.</summary>
    public class ColorFormat
    {
        private readonly Func<int> getRgb; private readonly Action<int> setRgb;
        private readonly Func<int> getScheme; private readonly Action<int> setScheme;
        private int rgb, scheme;
        private bool isRgb = true;
        public ColorFormat() { getRgb = () => rgb; setRgb = v => { rgb = v; isRgb = true; }; getScheme = () => isRgb ? 0 : scheme; setScheme = v => { scheme = v; isRgb = false; }; }
        internal ColorFormat(Func<int> gr, Action<int> sr, Func<int> gs, Action<int> ss) { getRgb = gr; setRgb = sr; getScheme = gs; setScheme = ss; }
        public int RGB { get => getRgb(); set => setRgb(value); }
        public PpColorSchemeIndex SchemeColor { get => (PpColorSchemeIndex)getScheme(); set => setScheme((int)value); }
        public MsoColorType Type => getScheme() == 0 ? MsoColorType.msoColorTypeRGB : MsoColorType.msoColorTypeScheme;
        public MsoThemeColorIndex ObjectThemeColor { get; set; } = MsoThemeColorIndex.msoNotThemeColor;
        public float TintAndShade { get; set; }
        public float Brightness { get; set; }
    }

    public class FillFormat
    {
        public MsoTriState Visible { get; set; } = MsoTriState.msoTrue;
        public ColorFormat ForeColor { get; } = new ColorFormat();
        public ColorFormat BackColor { get; } = new ColorFormat();
        public float Transparency { get; set; }
        public MsoFillType Type { get; internal set; } = MsoFillType.msoFillSolid;
        public MsoGradientStyle GradientStyle { get; private set; }
        public int GradientVariant { get; private set; }
        public MsoPresetGradientType PresetGradientType { get; private set; }
        public MsoPatternType Pattern { get; private set; }
        public MsoPresetTexture PresetTexture { get; private set; }
        public string PictureFile { get; private set; } = "";
        public void Solid() { Type = MsoFillType.msoFillSolid; Visible = MsoTriState.msoTrue; }
        public void Background() { Type = MsoFillType.msoFillBackground; }
        public void TwoColorGradient(MsoGradientStyle Style, int Variant) { Type = MsoFillType.msoFillGradient; GradientStyle = Style; GradientVariant = Variant; Visible = MsoTriState.msoTrue; }
        public void OneColorGradient(MsoGradientStyle Style, int Variant, float Degree) { Type = MsoFillType.msoFillGradient; GradientStyle = Style; GradientVariant = Variant; Visible = MsoTriState.msoTrue; }
        public void PresetGradient(MsoGradientStyle Style, int Variant, MsoPresetGradientType PresetGradientType) { Type = MsoFillType.msoFillGradient; GradientStyle = Style; GradientVariant = Variant; this.PresetGradientType = PresetGradientType; Visible = MsoTriState.msoTrue; }
        public void Patterned(MsoPatternType Pattern) { Type = MsoFillType.msoFillPatterned; this.Pattern = Pattern; Visible = MsoTriState.msoTrue; }
        public void PresetTextured(MsoPresetTexture PresetTexture) { Type = MsoFillType.msoFillTextured; this.PresetTexture = PresetTexture; Visible = MsoTriState.msoTrue; }
        public void UserPicture(string PictureFile) { Type = MsoFillType.msoFillPicture; this.PictureFile = PictureFile; Visible = MsoTriState.msoTrue; }
        public void UserTextured(string TextureFile) { Type = MsoFillType.msoFillTextured; PictureFile = TextureFile; }
    }

    public class LineFormat
    {
        public MsoTriState Visible { get; set; } = MsoTriState.msoTrue;
        public ColorFormat ForeColor { get; } = new ColorFormat();
        public ColorFormat BackColor { get; } = new ColorFormat();
        public float Weight { get; set; } = 0.75f;
        public MsoLineDashStyle DashStyle { get; set; } = MsoLineDashStyle.msoLineSolid;
        public MsoLineStyle Style { get; set; } = MsoLineStyle.msoLineSingle;
        public float Transparency { get; set; }
        public int BeginArrowheadStyle { get; set; } = 1;
        public int EndArrowheadStyle { get; set; } = 1;
    }

    public class ShadowFormat
    {
        public MsoTriState Visible { get; set; } = MsoTriState.msoFalse;
        public MsoShadowType Type { get => type; set { type = value; Visible = MsoTriState.msoTrue; } }
        private MsoShadowType type = MsoShadowType.msoShadow1;
        public float OffsetX { get; set; } = 2;
        public float OffsetY { get; set; } = 2;
        public float Transparency { get; set; }
        public ColorFormat ForeColor { get; } = new ColorFormat();
        public MsoTriState Obscured { get; set; }
    }

    public class ThreeDFormat
    {
        public MsoTriState Visible { get; set; } = MsoTriState.msoFalse;
        public float Depth { get; set; }
        public float RotationX { get; set; }
        public float RotationY { get; set; }
        public MsoPresetMaterial PresetMaterial { get; set; } = MsoPresetMaterial.msoMaterialMatte;
        public MsoPresetExtrusionDirection PresetExtrusionDirection { get; private set; } = MsoPresetExtrusionDirection.msoExtrusionNone;
        public ColorFormat ExtrusionColor { get; } = new ColorFormat();
        public MsoTriState Perspective { get; set; }
        public void SetExtrusionDirection(MsoPresetExtrusionDirection PresetExtrusionDirection) { this.PresetExtrusionDirection = PresetExtrusionDirection; Visible = MsoTriState.msoTrue; }
        public void SetThreeDFormat(int PresetThreeDFormat) { Visible = MsoTriState.msoTrue; }
        public void IncrementRotationX(float Increment) { RotationX += Increment; }
        public void IncrementRotationY(float Increment) { RotationY += Increment; }
    }

    public class PictureFormat
    {
        public float Brightness { get; set; } = 0.5f;
        public float Contrast { get; set; } = 0.5f;
        public int ColorType { get; set; } = 1;
        public float CropLeft { get; set; }
        public float CropRight { get; set; }
        public float CropTop { get; set; }
        public float CropBottom { get; set; }
        public int TransparencyColor { get; set; }
        public MsoTriState TransparentBackground { get; set; }
    }

    public class ActionSettings : IEnumerable
    {
        private readonly ActionSetting[] a = { new ActionSetting(), new ActionSetting() };
        public int Count => 2;
        [IndexerName("Item")] public ActionSetting this[PpMouseActivation Index] => a[(int)Index - 1];
        public IEnumerator GetEnumerator() => a.GetEnumerator();
    }
    public class ActionSetting
    {
        public PpActionType Action { get; set; } = PpActionType.ppActionNone;
        public string ActionVerb { get; set; } = "";
        public string Run { get; set; } = "";
        public string SlideShowName { get; set; } = "";
        public MsoTriState ShowAndReturn { get; set; }
        public MsoTriState AnimateAction { get; set; }
        public Hyperlink Hyperlink { get; } = new Hyperlink();
        public SoundEffect SoundEffect { get; } = new SoundEffect();
    }
    public class Hyperlink
    {
        public string Address { get; set; } = "";
        public string SubAddress { get; set; } = "";
        public string ScreenTip { get; set; } = "";
        public string TextToDisplay { get; set; } = "";
        public void Delete() { Address = ""; SubAddress = ""; }
        public void Follow() { }
    }
    public class SoundEffect
    {
        public PpSoundEffectType Type { get; set; } = PpSoundEffectType.ppSoundNone;
        public string Name { get; set; } = "";
        public void ImportFromFile(string FileName) { Name = Path.GetFileName(P.FixPath(FileName)); Type = PpSoundEffectType.ppSoundFile; }
        public void Play() { }
    }

    // ---- tables -------------------------------------------------------------------------------------------------

    public class Table
    {
        internal readonly Shape Owner;
        internal readonly List<List<Cell>> Grid = new List<List<Cell>>();
        internal readonly List<float> ColWidths = new List<float>();
        internal readonly List<float> RowHeights = new List<float>();
        internal Table(Shape owner, int rows, int cols)
        {
            Owner = owner;
            for (int c = 0; c < cols; c++) ColWidths.Add(owner.Width / Math.Max(1, cols));
            for (int r = 0; r < rows; r++) AddRow(r);
        }
        internal void AddRow(int at)
        {
            var row = Enumerable.Range(0, ColWidths.Count).Select(c => new Cell(this)).ToList();
            Grid.Insert(at, row);
            RowHeights.Insert(at, 30);
        }
        internal void AddCol(int at)
        {
            foreach (var row in Grid) row.Insert(at, new Cell(this));
            ColWidths.Insert(at, ColWidths.Count > 0 ? ColWidths.Average() : 100);
        }
        public Rows Rows => new Rows(this);
        public Columns Columns => new Columns(this);
        public Cell Cell(int Row, int Column)
        {
            if (Row < 1 || Row > Grid.Count || Column < 1 || Column > ColWidths.Count) throw new System.Runtime.InteropServices.COMException("Table.Cell : Integer out of range.");
            return Grid[Row - 1][Column - 1];
        }
        public object Parent => Owner;
        public MsoTriState FirstRow { get; set; } = MsoTriState.msoTrue;
        public MsoTriState FirstCol { get; set; }
        public MsoTriState LastRow { get; set; }
        public MsoTriState LastCol { get; set; }
        public MsoTriState HorizBanding { get; set; } = MsoTriState.msoTrue;
        public MsoTriState VertBanding { get; set; }
        public PpDirection TableDirection { get; set; } = PpDirection.ppDirectionLeftToRight;
        public string StyleId { get; private set; } = "";
        public void ApplyStyle(string StyleID = "", bool SaveFormatting = false) { this.StyleId = StyleID ?? ""; }
        public void MergeBorders() { }
    }

    public class Rows : IEnumerable
    {
        private readonly Table t;
        internal Rows(Table table) { t = table; }
        public int Count => t.Grid.Count;
        [IndexerName("Item")] public Row this[int Index] => new Row(t, Index);
        public Row Add(int BeforeRow = -1)
        {
            int at = BeforeRow < 1 ? t.Grid.Count : BeforeRow - 1;
            t.AddRow(at);
            return new Row(t, at + 1);
        }
        public IEnumerator GetEnumerator() => Enumerable.Range(1, Count).Select(i => this[i]).ToList().GetEnumerator();
    }
    public class Row
    {
        private readonly Table t; private readonly int i;
        internal Row(Table table, int index) { t = table; i = index; }
        public float Height { get => t.RowHeights[i - 1]; set => t.RowHeights[i - 1] = value; }
        public CellRange Cells => new CellRange(t.Grid[i - 1].ToList());
        public int RowIndex => i;
        public void Delete() { t.Grid.RemoveAt(i - 1); t.RowHeights.RemoveAt(i - 1); }
        public void Select() { }
    }
    public class Columns : IEnumerable
    {
        private readonly Table t;
        internal Columns(Table table) { t = table; }
        public int Count => t.ColWidths.Count;
        [IndexerName("Item")] public Column this[int Index] => new Column(t, Index);
        public Column Add(int BeforeColumn = -1)
        {
            int at = BeforeColumn < 1 ? t.ColWidths.Count : BeforeColumn - 1;
            t.AddCol(at);
            return new Column(t, at + 1);
        }
        public IEnumerator GetEnumerator() => Enumerable.Range(1, Count).Select(i => this[i]).ToList().GetEnumerator();
    }
    public class Column
    {
        private readonly Table t; private readonly int i;
        internal Column(Table table, int index) { t = table; i = index; }
        public float Width { get => t.ColWidths[i - 1]; set => t.ColWidths[i - 1] = value; }
        public CellRange Cells => new CellRange(t.Grid.Select(r => r[i - 1]).ToList());
        public void Delete() { foreach (var r in t.Grid) r.RemoveAt(i - 1); t.ColWidths.RemoveAt(i - 1); }
        public void Select() { }
    }
    public class CellRange : IEnumerable
    {
        private readonly List<Cell> list;
        internal CellRange(List<Cell> l) { list = l; }
        public int Count => list.Count;
        [IndexerName("Item")] public Cell this[int Index] => list[Index - 1];
        public Borders Borders => list.Count > 0 ? list[0].Borders : new Borders();
        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }
    /// <summary>A table cell: its text lives in Shape.TextFrame.</summary>
    public class Cell
    {
        internal readonly Table T;
        internal Cell(Table t) { T = t; Shape = new Shape(null, "Cell", MsoShapeType.msoAutoShape) { HasText = true }; Shape.TableCellOf = t; }
        public Shape Shape { get; }
        public Borders Borders { get; } = new Borders();
        public MsoTriState Selected => MsoTriState.msoFalse;
        internal Cell MergedInto;
        public void Merge(Cell MergeTo) { MergeTo.MergedInto = this; }
        public void Split(int NumRows, int NumColumns) { }
        public void Select() { }
    }
    public class Borders : IEnumerable
    {
        private readonly LineFormat[] b = Enumerable.Range(0, 6).Select(i => new LineFormat { Visible = MsoTriState.msoFalse }).ToArray();
        public int Count => 6;
        [IndexerName("Item")] public LineFormat this[PpBorderType BorderType] => b[(int)BorderType - 1];
        public IEnumerator GetEnumerator() => b.GetEnumerator();
    }

    // ---- animation ------------------------------------------------------------------------------------------

    /// <summary>The older animation settings of a shape; Animate adds/removes the shape's click effect in the slide's main sequence.</summary>
    public class AnimationSettings
    {
        private readonly Shape s;
        internal AnimationSettings(Shape shape) { s = shape; }
        private Sequence Seq => s.Slide?.TimeLine.MainSequence;
        private Effect Eff => Seq?.List.FirstOrDefault(e => e.Shape == s);
        public MsoTriState Animate
        {
            get => P.TS(Eff != null);
            set
            {
                if (Seq == null) return;
                if (P.B(value)) { if (Eff == null) Seq.AddEffect(s, MsoAnimEffect.msoAnimEffectAppear); }
                else Seq.RemoveFor(s);
            }
        }
        public int AnimationOrder
        {
            get => Eff == null ? 0 : Seq.List.Where(e => e.Timing.TriggerType == MsoAnimTriggerType.msoAnimTriggerOnPageClick).ToList().IndexOf(Eff) + 1;
            set { var e = Eff; if (e != null) { Seq.List.Remove(e); Seq.List.Insert(Math.Max(0, Math.Min(value - 1, Seq.List.Count)), e); } }
        }
        public PpEntryEffect EntryEffect { get; set; } = PpEntryEffect.ppEffectAppear;
        public PpTextLevelEffect TextLevelEffect { get; set; } = PpTextLevelEffect.ppAnimateByAllLevels;
        public int TextUnitEffect { get; set; }
        public PpAdvanceMode AdvanceMode
        {
            get => Eff != null && Eff.Timing.TriggerType == MsoAnimTriggerType.msoAnimTriggerAfterPrevious ? PpAdvanceMode.ppAdvanceOnTime : PpAdvanceMode.ppAdvanceOnClick;
            set { var e = Eff; if (e != null) e.Timing.TriggerType = value == PpAdvanceMode.ppAdvanceOnTime ? MsoAnimTriggerType.msoAnimTriggerAfterPrevious : MsoAnimTriggerType.msoAnimTriggerOnPageClick; }
        }
        public float AdvanceTime { get; set; }
        public PpAfterEffect AfterEffect { get; set; } = PpAfterEffect.ppAfterEffectNothing;
        public MsoTriState AnimateBackground { get; set; }
        public MsoTriState AnimateTextInReverse { get; set; }
        public PpChartUnitEffect ChartUnitEffect { get; set; } = PpChartUnitEffect.ppAnimateChartAllAtOnce;
        public ColorFormat DimColor { get; } = new ColorFormat();
        public SoundEffect SoundEffect { get; } = new SoundEffect();
    }

    public class TimeLine
    {
        public Sequence MainSequence { get; } = new Sequence();
        public Sequences InteractiveSequences { get; } = new Sequences();
    }

    public class Sequences : IEnumerable
    {
        internal readonly List<Sequence> List = new List<Sequence>();
        public int Count => List.Count;
        [IndexerName("Item")] public Sequence this[int Index] => List[Index - 1];
        public Sequence Add(int Index = -1) { var s = new Sequence(); if (Index < 1) List.Add(s); else List.Insert(Index - 1, s); return s; }
        public IEnumerator GetEnumerator() => List.ToList().GetEnumerator();
    }

    /// <summary>The effects of a slide in play order; ClickCount is the number of clicks the show waits for.</summary>
    public class Sequence : IEnumerable
    {
        internal readonly List<Effect> List = new List<Effect>();
        public int Count => List.Count;
        [IndexerName("Item")] public Effect this[int Index] => List[Index - 1];
        internal int ClickCount => List.Count(e => e.Timing.TriggerType == MsoAnimTriggerType.msoAnimTriggerOnPageClick);

        public Effect AddEffect(Shape Shape, MsoAnimEffect effectId, MsoAnimateByLevel Level = MsoAnimateByLevel.msoAnimateLevelNone,
            MsoAnimTriggerType trigger = MsoAnimTriggerType.msoAnimTriggerOnPageClick, int Index = -1)
        {
            var e = new Effect(this, Shape) { EffectType = effectId };
            e.Timing.TriggerType = trigger;
            e.EffectInformation.BuildByLevelEffect = Level;
            if (Index < 1 || Index > List.Count) List.Add(e); else List.Insert(Index - 1, e);
            return e;
        }
        public Effect FindFirstAnimationFor(Shape Shape) => List.FirstOrDefault(e => e.Shape == Shape);
        public Effect FindFirstAnimationForClick(int click)
        {
            int n = 0;
            foreach (var e in List) { if (e.Timing.TriggerType == MsoAnimTriggerType.msoAnimTriggerOnPageClick) n++; if (n == click) return e; }
            return null;
        }
        public Effect ConvertToBuildLevel(Effect Effect, MsoAnimateByLevel Level) { Effect.EffectInformation.BuildByLevelEffect = Level; return Effect; }
        public Effect ConvertToAfterEffect(Effect Effect, MsoAnimAfterEffect After, int DimColor = 0, int DimSchemeColor = 0) { Effect.EffectInformation.AfterEffect = After; return Effect; }
        public Effect ConvertToAnimateBackground(Effect Effect, MsoTriState AnimateBackground) { Effect.EffectInformation.AnimateBackground = AnimateBackground; return Effect; }
        public Effect ConvertToTextUnitEffect(Effect Effect, MsoAnimTextUnitEffect unitEffect) { Effect.EffectInformation.TextUnitEffect = unitEffect; return Effect; }
        public Effect Clone(Effect Effect, int Index = -1)
        {
            var e = AddEffect(Effect.Shape, Effect.EffectType, Effect.EffectInformation.BuildByLevelEffect, Effect.Timing.TriggerType, Index);
            e.Timing.Duration = Effect.Timing.Duration;
            return e;
        }
        internal void RemoveFor(Shape s) => List.RemoveAll(e => e.Shape == s);
        public IEnumerator GetEnumerator() => List.ToList().GetEnumerator();
    }

    public class Effect
    {
        private readonly Sequence seq;
        internal Effect(Sequence s, Shape shape) { seq = s; Shape = shape; EffectInformation = new EffectInformation(); }
        public Shape Shape { get; set; }
        public MsoAnimEffect EffectType { get; set; }
        public Timing Timing { get; } = new Timing();
        public EffectParameters EffectParameters { get; } = new EffectParameters();
        public EffectInformation EffectInformation { get; }
        public int Index => seq.List.IndexOf(this) + 1;
        public AnimationBehaviors Behaviors => behaviors ?? (behaviors = new AnimationBehaviors(this));
        private AnimationBehaviors behaviors;
        public int Paragraph { get; set; }
        public MsoTriState Exit { get; set; }
        public string DisplayName => EffectType.ToString().Replace("msoAnimEffect", "");
        public void Delete() { seq.List.Remove(this); }
        public void MoveTo(int toPos) { seq.List.Remove(this); seq.List.Insert(Math.Max(0, Math.Min(toPos - 1, seq.List.Count)), this); }
        public void MoveBefore(Effect Effect) { seq.List.Remove(this); seq.List.Insert(seq.List.IndexOf(Effect), this); }
        public void MoveAfter(Effect Effect) { seq.List.Remove(this); seq.List.Insert(seq.List.IndexOf(Effect) + 1, this); }
    }

    /// <summary>The behaviours of an effect; a motion-path or colour effect starts with one.</summary>
    public class AnimationBehaviors : IEnumerable
    {
        internal readonly List<AnimationBehavior> List = new List<AnimationBehavior>();
        internal AnimationBehaviors(Effect e)
        {
            string n = e.EffectType.ToString();
            var t = n.StartsWith("msoAnimEffectPath") ? MsoAnimType.msoAnimTypeMotion : n.Contains("Color") ? MsoAnimType.msoAnimTypeColor : MsoAnimType.msoAnimTypeSet;
            List.Add(new AnimationBehavior(e, t));
        }
        private Effect owner => List[0].Effect;
        public int Count => List.Count;
        [IndexerName("Item")] public AnimationBehavior this[int Index] => List[Index - 1];
        public AnimationBehavior Add(MsoAnimType Type, int Index = -1)
        {
            var b = new AnimationBehavior(owner, Type);
            if (Index < 1) List.Add(b); else List.Insert(Index - 1, b);
            return b;
        }
        public IEnumerator GetEnumerator() => List.ToList().GetEnumerator();
    }
    public enum MsoAnimType { msoAnimTypeMixed = -2, msoAnimTypeNone = 0, msoAnimTypeMotion = 1, msoAnimTypeColor = 2, msoAnimTypeScale = 3, msoAnimTypeRotation = 4, msoAnimTypeProperty = 5, msoAnimTypeCommand = 6, msoAnimTypeFilter = 7, msoAnimTypeSet = 8 }

    public class AnimationBehavior
    {
        internal readonly Effect Effect;
        internal AnimationBehavior(Effect e, MsoAnimType t) { Effect = e; Type = t; }
        public MsoAnimType Type { get; set; }
        /// <summary>The behaviour's timing is the effect's.</summary>
        public Timing Timing => Effect.Timing;
        public MotionEffect MotionEffect { get; } = new MotionEffect();
        public ColorEffect ColorEffect { get; } = new ColorEffect();
        public RotationEffect RotationEffect { get; } = new RotationEffect();
        public ScaleEffect ScaleEffect { get; } = new ScaleEffect();
        public MsoTriState Accumulate { get; set; }
        public MsoTriState Additive { get; set; }
        public void Delete() { }
    }
    public class MotionEffect
    {
        public string Path { get; set; } = "";
        public float FromX { get; set; }
        public float FromY { get; set; }
        public float ToX { get; set; }
        public float ToY { get; set; }
        public float ByX { get; set; }
        public float ByY { get; set; }
    }
    public class ColorEffect
    {
        public ColorFormat From { get; } = new ColorFormat();
        public ColorFormat To { get; } = new ColorFormat();
        public ColorFormat By { get; } = new ColorFormat();
    }
    public class RotationEffect { public float By { get; set; } public float From { get; set; } public float To { get; set; } }
    public class ScaleEffect { public float ByX { get; set; } public float ByY { get; set; } public float FromX { get; set; } public float FromY { get; set; } public float ToX { get; set; } public float ToY { get; set; } }

    public class Timing
    {
        public MsoAnimTriggerType TriggerType { get; set; } = MsoAnimTriggerType.msoAnimTriggerOnPageClick;
        public float TriggerDelayTime { get; set; }
        public Shape TriggerShape { get; set; }
        public float Duration { get; set; } = 0.5f;
        public float Speed { get; set; } = 1;
        public float Accelerate { get; set; }
        public float Decelerate { get; set; }
        public MsoTriState AutoReverse { get; set; }
        public int RepeatCount { get; set; }
        public float RepeatDuration { get; set; }
        public MsoAnimEffectRestart Restart { get; set; } = MsoAnimEffectRestart.msoAnimEffectRestartAlways;
        public MsoTriState RewindAtEnd { get; set; }
        public MsoTriState SmoothStart { get; set; }
        public MsoTriState SmoothEnd { get; set; }
        public MsoTriState BounceEnd { get; set; }
    }

    public class EffectParameters
    {
        public MsoAnimDirection Direction { get; set; } = MsoAnimDirection.msoAnimDirectionNone;
        public float Amount { get; set; }
        public float Size { get; set; }
        public ColorFormat Color2 { get; } = new ColorFormat();
        public string FontName { get; set; } = "";
        public MsoTriState Relative { get; set; }
    }

    public class EffectInformation
    {
        public MsoAnimAfterEffect AfterEffect { get; internal set; } = MsoAnimAfterEffect.msoAnimAfterEffectNone;
        public MsoTriState AnimateBackground { get; internal set; }
        public MsoTriState AnimateTextInReverse { get; internal set; }
        public MsoAnimateByLevel BuildByLevelEffect { get; internal set; }
        public ColorFormat Dim { get; } = new ColorFormat();
        public SoundEffect SoundEffect { get; } = new SoundEffect();
        public MsoAnimTextUnitEffect TextUnitEffect { get; internal set; }
        public PlaySettings PlaySettings { get; } = new PlaySettings();
    }
    public class PlaySettings
    {
        public MsoTriState PlayOnEntry { get; set; }
        public MsoTriState HideWhileNotPlaying { get; set; }
        public MsoTriState LoopUntilStopped { get; set; }
    }

    public class SlideShowTransition
    {
        public MsoTriState AdvanceOnClick { get; set; } = MsoTriState.msoTrue;
        public MsoTriState AdvanceOnTime { get; set; }
        public float AdvanceTime { get; set; }
        public PpEntryEffect EntryEffect { get; set; } = PpEntryEffect.ppEffectNone;
        public MsoTriState Hidden { get; set; } = MsoTriState.msoFalse;
        public PpTransitionSpeed Speed { get; set; } = PpTransitionSpeed.ppTransitionSpeedFast;
        public float Duration { get; set; }
        public SoundEffect SoundEffect { get; } = new SoundEffect();
        public MsoTriState LoopSoundUntilNext { get; set; }
    }

    public partial class Shape
    {
        internal Table TableCellOf;
        /// <summary>A table cell's shape has its column's width and its row's height.</summary>
        private float CellSize(bool isWidth, float own)
        {
            var g = TableCellOf?.Grid;
            int r = g == null ? -1 : g.FindIndex(row => row.Any(c => c.Shape == this));
            if (r < 0) return own;
            return isWidth ? TableCellOf.ColWidths[g[r].FindIndex(c => c.Shape == this)] : TableCellOf.RowHeights[r];
        }
    }
}

namespace Microsoft.Office.Core
{
    public enum MsoAlignCmd { msoAlignLefts = 0, msoAlignCenters = 1, msoAlignRights = 2, msoAlignTops = 3, msoAlignMiddles = 4, msoAlignBottoms = 5 }
    public enum MsoDistributeCmd { msoDistributeHorizontally = 0, msoDistributeVertically = 1 }
    public enum MsoTextEffectAlignment { msoTextEffectAlignmentMixed = -2, msoTextEffectAlignmentLeft = 1, msoTextEffectAlignmentCentered = 2, msoTextEffectAlignmentRight = 3 }

    /// <summary>The newer text frame of a shape (same text as TextFrame).</summary>
    public class TextFrame2
    {
        private readonly Microsoft.Office.Interop.PowerPoint.TextFrame tf;
        internal TextFrame2(Microsoft.Office.Interop.PowerPoint.TextBody b) { tf = new Microsoft.Office.Interop.PowerPoint.TextFrame(b); }
        public TextRange2 TextRange => new TextRange2(tf.TextRange);
        public MsoTriState HasText => tf.HasText;
        public MsoAutoSize AutoSize { get; set; } = MsoAutoSize.msoAutoSizeNone;
        public MsoTriState WordWrap { get => tf.WordWrap; set => tf.WordWrap = value; }
        public float MarginLeft { get => tf.MarginLeft; set => tf.MarginLeft = value; }
        public float MarginRight { get => tf.MarginRight; set => tf.MarginRight = value; }
        public float MarginTop { get => tf.MarginTop; set => tf.MarginTop = value; }
        public float MarginBottom { get => tf.MarginBottom; set => tf.MarginBottom = value; }
        public MsoVerticalAnchor VerticalAnchor { get => tf.VerticalAnchor; set => tf.VerticalAnchor = value; }
        public MsoHorizontalAnchor HorizontalAnchor { get => tf.HorizontalAnchor; set => tf.HorizontalAnchor = value; }
        public MsoTextOrientation Orientation { get => tf.Orientation; set => tf.Orientation = value; }
        public void DeleteText() => tf.DeleteText();
    }

    public class TextRange2 : IEnumerable
    {
        private readonly Microsoft.Office.Interop.PowerPoint.TextRange r;
        internal TextRange2(Microsoft.Office.Interop.PowerPoint.TextRange range) { r = range; }
        public string Text { get => r.Text; set => r.Text = value; }
        public int Start => r.Start;
        public int Length => r.Length;
        public int Count => r.Count;
        public Font2 Font => new Font2(r.Font);
        public ParagraphFormat2 ParagraphFormat => new ParagraphFormat2(r.ParagraphFormat);
        /// <summary>Paragraphs(Start, Length); Start 0 (or -1) takes all of them.</summary>
        public TextRange2 Paragraphs(int Start = -1, int Length = -1) => new TextRange2(r.Paragraphs(Start == 0 ? -1 : Start, Length));
        public float BoundLeft => r.BoundLeft;
        public float BoundTop => r.BoundTop;
        public float BoundWidth => r.BoundWidth;
        public float BoundHeight => r.BoundHeight;
        public TextRange2 Runs(int Start = -1, int Length = -1) => new TextRange2(r.Runs(Start, Length));
        public TextRange2 Characters(int Start = -1, int Length = -1) => new TextRange2(r.Characters(Start, Length));
        public TextRange2 Words(int Start = -1, int Length = -1) => new TextRange2(r.Words(Start, Length));
        public TextRange2 Lines(int Start = -1, int Length = -1) => new TextRange2(r.Lines(Start, Length));
        public TextRange2 InsertAfter(string NewText = "") => new TextRange2(r.InsertAfter(NewText));
        public TextRange2 InsertBefore(string NewText = "") => new TextRange2(r.InsertBefore(NewText));
        public void Delete() => r.Delete();
        public void Select() => r.Select();
        public IEnumerator GetEnumerator() { foreach (Microsoft.Office.Interop.PowerPoint.TextRange t in r) yield return new TextRange2(t); }
    }

    public class Font2
    {
        private readonly Microsoft.Office.Interop.PowerPoint.Font f;
        internal Font2(Microsoft.Office.Interop.PowerPoint.Font font) { f = font; Fill = new FillFormat2(f); }
        public float Size { get => f.Size; set => f.Size = value; }
        public string Name { get => f.Name; set => f.Name = value; }
        public MsoTriState Bold { get => f.Bold; set => f.Bold = value; }
        public MsoTriState Italic { get => f.Italic; set => f.Italic = value; }
        public int UnderlineStyle { get => P2.B(f.Underline) ? 1 : 0; set => f.Underline = value != 0 ? MsoTriState.msoTrue : MsoTriState.msoFalse; }
        public FillFormat2 Fill { get; }
    }
    internal static class P2 { public static bool B(MsoTriState t) => t != MsoTriState.msoFalse; }

    public class FillFormat2
    {
        private readonly Microsoft.Office.Interop.PowerPoint.Font f;
        internal FillFormat2(Microsoft.Office.Interop.PowerPoint.Font font) { f = font; }
        public Microsoft.Office.Interop.PowerPoint.ColorFormat ForeColor => f.Color;
        public MsoTriState Visible { get; set; } = MsoTriState.msoTrue;
        public float Transparency { get; set; }
        public void Solid() { }
    }

    public class ParagraphFormat2
    {
        private readonly Microsoft.Office.Interop.PowerPoint.ParagraphFormat p;
        internal ParagraphFormat2(Microsoft.Office.Interop.PowerPoint.ParagraphFormat pf) { p = pf; }
        public MsoParagraphAlignment Alignment
        {
            get => (MsoParagraphAlignment)(int)p.Alignment;
            set => p.Alignment = (Microsoft.Office.Interop.PowerPoint.PpParagraphAlignment)(int)value;
        }
        public float SpaceBefore { get => p.SpaceBefore; set => p.SpaceBefore = value; }
        public float SpaceAfter { get => p.SpaceAfter; set => p.SpaceAfter = value; }
        public float SpaceWithin { get => p.SpaceWithin; set => p.SpaceWithin = value; }
        public BulletFormat2 Bullet => new BulletFormat2(p.Bullet);
    }

    public class BulletFormat2
    {
        private readonly Microsoft.Office.Interop.PowerPoint.BulletFormat b;
        internal BulletFormat2(Microsoft.Office.Interop.PowerPoint.BulletFormat bullet) { b = bullet; }
        public int Character { get => b.Character; set => b.Character = value; }
        public MsoTriState Visible { get => b.Visible; set => b.Visible = value; }
    }
}
