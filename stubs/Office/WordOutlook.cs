// Stand-in for the Office object model: Word (Microsoft.Office.Interop.Word: documents with paragraphs
// and tables, as the add-in's TXLT import reads them) and Outlook (Microsoft.Office.Interop.Outlook:
// mail items, as the add-in sends sessions by e-mail). A Word document is read from / saved to a plain
// XML file (<document><p>..</p><table><row><cell><p>..</p><picture file=".."/></cell></row></table>);
// Open also reads a .docx (its paragraphs and tables); a binary .doc cannot be read here;
// a mail item that is sent or displayed is written as a text file (headers, body, attachment paths)
// into the folder named by OFFICE_STUB_OUT.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text;
using System.Xml.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using W = DocumentFormat.OpenXml.Wordprocessing;

namespace Microsoft.Office.Interop.Word
{
    public enum WdSaveOptions { wdDoNotSaveChanges = 0, wdSaveChanges = -1, wdPromptToSaveChanges = -2 }

    public class Application
    {
        public Application() { Documents = new Documents(this); }
        public Documents Documents { get; }
        public bool Visible { get; set; }
        public string Version => "14.0";
        public Document ActiveDocument => Documents.List.LastOrDefault();
        public void Quit(object SaveChanges = null, object OriginalFormat = null, object RouteDocument = null) { Documents.List.Clear(); }
    }

    public class Documents : IEnumerable
    {
        private readonly Application app;
        internal readonly List<Document> List = new List<Document>();
        internal Documents(Application a) { app = a; }
        public int Count => List.Count;
        [IndexerName("Item")] public Document this[object Index] => List[Convert.ToInt32(Index) - 1];
        public Document Add(object Template = null, object NewTemplate = null, object DocumentType = null, object Visible = null)
        {
            var d = new Document(app) { Name = "Document" + (List.Count + 1) };
            d.Paras.Add("");
            List.Add(d);
            return d;
        }
        /// <summary>Opens a document saved as this stand-in's XML, or a plain text file (one paragraph per line).</summary>
        public Document Open(object FileName, object ConfirmConversions = null, object ReadOnly = null, object AddToRecentFiles = null,
            object PasswordDocument = null, object PasswordTemplate = null, object Revert = null, object WritePasswordDocument = null,
            object WritePasswordTemplate = null, object Format = null, object Encoding = null, object Visible = null,
            object OpenAndRepair = null, object DocumentDirection = null, object NoEncodingDialog = null, object XMLTransform = null)
        {
            string path = Convert.ToString(FileName);
            if (Path.DirectorySeparatorChar != '\\') path = path.Replace('\\', '/');
            if (!File.Exists(path)) throw new System.Runtime.InteropServices.COMException("This file could not be found. (" + FileName + ")");
            var d = new Document(app) { Name = Path.GetFileName(path), FullName = Path.GetFullPath(path) };
            d.Load(path);
            List.Add(d);
            return d;
        }
        public IEnumerator GetEnumerator() => List.ToList().GetEnumerator();
    }

    public class Document
    {
        private readonly Application app;
        internal readonly List<string> Paras = new List<string>();
        internal readonly List<Table> TableList = new List<Table>();
        internal Document(Application a) { app = a; }
        public string Name { get; internal set; }
        public string FullName { get; internal set; } = "";
        public Application Application => app;
        public Tables Tables => new Tables(this);
        public Paragraphs Paragraphs => new Paragraphs(this);
        public Range Content => new Range(() => string.Join("\r", Paras) + "\r", v => { Paras.Clear(); Paras.AddRange(v.TrimEnd('\r').Split('\r')); });
        public Range Range(object Start = null, object End = null) => Content;
        public bool Saved { get; set; } = true;

        internal void Load(string path)
        {
            var head = new byte[4];
            using (var f = File.OpenRead(path)) f.Read(head, 0, 4);
            if (head[0] == 0xD0 && head[1] == 0xCF) throw new System.Runtime.InteropServices.COMException("The binary Word format (.doc) cannot be read by this stand-in. (" + path + ")");
            if (head[0] == 'P' && head[1] == 'K') { LoadDocx(path); return; }
            string text = File.ReadAllText(path);
            XElement root = null;
            try { root = XElement.Parse(text); } catch { }
            if (root == null || root.Name.LocalName != "document")
            {
                Paras.AddRange(text.Replace("\r\n", "\n").Split('\n'));
                return;
            }
            foreach (var e in root.Elements())
            {
                if (e.Name == "p") Paras.Add(e.Value);
                else if (e.Name == "table")
                {
                    var t = new Table();
                    foreach (var r in e.Elements("row"))
                        t.Grid.Add(r.Elements("cell").Select(c => new Cell(t)
                        {
                            Text = string.Join("\r", c.Elements("p").Select(p => p.Value)),
                            Pictures = c.Elements("picture").Select(p => (string)p.Attribute("file")).ToList()
                        }).ToList());
                    TableList.Add(t);
                }
            }
        }

        /// <summary>A .docx (Office Open XML): the body's paragraphs and tables in order. As in Word, each paragraph
        /// of a cell is a paragraph of the document too, a cell's last one ending in CR and Chr(7), and each row ends
        /// with its own end-of-row paragraph (CR Chr(7)); tabs and line breaks are Chr(9) and Chr(11).</summary>
        private void LoadDocx(string path)
        {
            string Txt(OpenXmlElement p) => string.Concat(p.Descendants().Select(x => x is W.Text t ? t.Text : x is W.TabChar ? "\t" : x is W.Break ? "\v" : ""));
            using (var doc = WordprocessingDocument.Open(path, false))
                foreach (var e in doc.MainDocumentPart.Document.Body.ChildElements)
                {
                    if (e is W.Paragraph p) Paras.Add(Txt(p));
                    if (!(e is W.Table tb)) continue;
                    var t = new Table();
                    foreach (var r in tb.Elements<W.TableRow>())
                    {
                        var ps = r.Elements<W.TableCell>().Select(c => c.Elements<W.Paragraph>().Select(Txt).ToList()).ToList();
                        t.Grid.Add(ps.Select(c => new Cell(t) { Text = string.Join("\r", c) }).ToList());
                        foreach (var c in ps) { c[c.Count - 1] += "\r\a"; Paras.AddRange(c); }
                        Paras.Add("\r\a");
                    }
                    TableList.Add(t);
                }
        }

        public void SaveAs(object FileName = null, object FileFormat = null, params object[] rest)
        {
            string path = Convert.ToString(FileName);
            if (Path.DirectorySeparatorChar != '\\') path = path.Replace('\\', '/');
            var root = new XElement("document", Paras.Select(p => new XElement("p", p)),
                TableList.Select(t => new XElement("table", t.Grid.Select(r => new XElement("row", r.Select(c =>
                    new XElement("cell", c.Text.Split('\r').Select(p => new XElement("p", p)), c.Pictures.Select(f => new XElement("picture", new XAttribute("file", f))))))))));
            root.Save(path);
            FullName = Path.GetFullPath(path); Name = Path.GetFileName(path); Saved = true;
        }
        public void Save() { if (FullName.Length > 0) SaveAs(FullName); }
        public void Close(object SaveChanges = null, object OriginalFormat = null, object RouteDocument = null)
        {
            if (SaveChanges is bool b && b) Save();
            app.Documents.List.Remove(this);
        }
        public void Activate() { }
    }

    public class Paragraphs : IEnumerable
    {
        private readonly Document d;
        internal Paragraphs(Document doc) { d = doc; }
        public int Count => d.Paras.Count;
        [IndexerName("Item")] public Paragraph this[int Index] => new Paragraph(d, Index - 1);
        public IEnumerator GetEnumerator() => Enumerable.Range(1, Count).Select(i => this[i]).ToList().GetEnumerator();
    }
    public class Paragraph
    {
        private readonly Document d; private readonly int i;
        internal Paragraph(Document doc, int index) { d = doc; i = index; }
        public Range Range => new Range(() => d.Paras[i].EndsWith("\a") ? d.Paras[i] : d.Paras[i] + "\r", v => d.Paras[i] = v.TrimEnd('\r'));
    }

    public class Tables : IEnumerable
    {
        private readonly Document d;
        internal Tables(Document doc) { d = doc; }
        public int Count => d.TableList.Count;
        [IndexerName("Item")]
        public Table this[int Index]
        {
            get
            {
                if (Index < 1 || Index > d.TableList.Count) throw new System.Runtime.InteropServices.COMException("The requested member of the collection does not exist.");
                return d.TableList[Index - 1];
            }
        }
        public Table Add(Range Range, int NumRows, int NumColumns, object DefaultTableBehavior = null, object AutoFitBehavior = null)
        {
            var t = new Table();
            for (int r = 0; r < NumRows; r++) t.Grid.Add(Enumerable.Range(0, NumColumns).Select(c => new Cell(t)).ToList());
            d.TableList.Add(t);
            return t;
        }
        public IEnumerator GetEnumerator() => d.TableList.ToList().GetEnumerator();
    }

    public class Table
    {
        internal readonly List<List<Cell>> Grid = new List<List<Cell>>();
        public Cell Cell(int Row, int Column) => Grid[Row - 1][Column - 1];
        public Columns Columns => new Columns(this);
        public Rows Rows => new Rows(this);
        public Range Range => new Range(() => string.Join("\r", Grid.SelectMany(r => r.Select(c => c.Text))), v => { });
    }
    public class Columns
    {
        private readonly Table t;
        internal Columns(Table table) { t = table; }
        public int Count => t.Grid.Count == 0 ? 0 : t.Grid.Max(r => r.Count);
        [IndexerName("Item")] public Column this[int Index] => new Column(t, Index);
    }
    public class Column
    {
        private readonly Table t; private readonly int i;
        internal Column(Table table, int index) { t = table; i = index; }
        public Cells Cells => new Cells(t.Grid.Where(r => r.Count >= i).Select(r => r[i - 1]).ToList());
    }
    public class Rows
    {
        private readonly Table t;
        internal Rows(Table table) { t = table; }
        public int Count => t.Grid.Count;
        [IndexerName("Item")] public Row this[int Index] => new Row(t, Index);
    }
    public class Row
    {
        private readonly Table t; private readonly int i;
        internal Row(Table table, int index) { t = table; i = index; }
        public Cells Cells => new Cells(t.Grid[i - 1].ToList());
    }
    public class Cells : IEnumerable
    {
        private readonly List<Cell> list;
        internal Cells(List<Cell> l) { list = l; }
        public int Count => list.Count;
        [IndexerName("Item")] public Cell this[int Index] => list[Index - 1];
        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }
    /// <summary>A table cell: Range.Text ends with CR and the end-of-cell mark Chr(7), as in Word.</summary>
    public class Cell
    {
        private readonly Table t;
        internal Cell(Table table) { t = table; }
        internal string Text = "";
        internal List<string> Pictures = new List<string>();
        public int RowIndex => t.Grid.FindIndex(r => r.Contains(this)) + 1;
        public int ColumnIndex => t.Grid.First(r => r.Contains(this)).IndexOf(this) + 1;
        public Range Range => new Range(() => Text + "\r\a", v => Text = v.Replace("\a", "").TrimEnd('\r'), Pictures);
    }

    public class Range
    {
        private readonly Func<string> get; private readonly Action<string> set;
        private readonly List<string> pictures;
        internal Range(Func<string> g, Action<string> s, List<string> pics = null) { get = g; set = s; pictures = pics ?? new List<string>(); }
        public string Text { get => get(); set => set(value ?? ""); }
        public InlineShapes InlineShapes => new InlineShapes(pictures);
        public void InsertAfter(string Text) { set(get().TrimEnd('\r', '\a') + Text); }
        public void InsertBefore(string Text) { set(Text + get()); }
        public void Delete() { set(""); }
        public void CopyAsPicture() { }
    }

    public class InlineShapes : IEnumerable
    {
        private readonly List<string> files;
        internal InlineShapes(List<string> f) { files = f; }
        public int Count => files.Count;
        [IndexerName("Item")]
        public InlineShape this[int Index]
        {
            get
            {
                if (Index < 1 || Index > files.Count) throw new System.Runtime.InteropServices.COMException("The requested member of the collection does not exist.");
                return new InlineShape(files[Index - 1]);
            }
        }
        public IEnumerator GetEnumerator() => files.Select(f => new InlineShape(f)).ToList().GetEnumerator();
    }

    /// <summary>A picture in the text; Range.CopyAsPicture puts it on PowerPoint's clipboard for Shapes.Paste.</summary>
    public class InlineShape
    {
        internal readonly string File_;
        internal InlineShape(string file) { File_ = file; }
        public InlineShapeRange Range => new InlineShapeRange(File_);
        public float Width { get; set; } = 100;
        public float Height { get; set; } = 100;
    }
    public class InlineShapeRange
    {
        private readonly string file;
        internal InlineShapeRange(string f) { file = f; }
        public void CopyAsPicture() { Microsoft.Office.Interop.PowerPoint.PictureClipboard.Put(file); }
        public string Text => "";
    }
}

namespace Microsoft.Office.Interop.PowerPoint
{
    internal static class PictureClipboard
    {
        internal static void Put(string file)
        {
            var s = new Shape(null, null, Microsoft.Office.Core.MsoShapeType.msoPicture) { PictureFile = file, Width = 100, Height = 100 };
            try
            {
                string p = System.IO.Path.DirectorySeparatorChar == '\\' ? file : file.Replace('\\', '/');
                using (var img = System.Drawing.Image.FromFile(p)) { s.Width = img.Width * 72f / 96; s.Height = img.Height * 72f / 96; }
            }
            catch { }
            Clipboard.Shapes = new List<Shape> { s };
            Clipboard.Slides = new List<Slide>();
        }
    }
}

namespace Microsoft.Office.Interop.Outlook
{
    public enum OlItemType { olMailItem = 0, olAppointmentItem = 1, olContactItem = 2, olTaskItem = 3, olJournalItem = 4, olNoteItem = 5, olPostItem = 6, olDistributionListItem = 7 }

    public class Application
    {
        public object CreateItem(OlItemType ItemType)
        {
            if (ItemType != OlItemType.olMailItem) throw new System.Runtime.InteropServices.COMException("Only mail items are available.");
            return new MailItem();
        }
    }

    /// <summary>A mail message; Send and Display write it to a text file in OFFICE_STUB_OUT.</summary>
    public class MailItem
    {
        public Recipients Recipients { get; } = new Recipients();
        public Attachments Attachments { get; } = new Attachments();
        public string Subject { get; set; } = "";
        public string Body { get; set; } = "";
        public string HTMLBody { get; set; } = "";
        public string To { get => string.Join(";", Recipients.List.Select(r => r.Name)); set { Recipients.List.Clear(); foreach (var a in (value ?? "").Split(';')) if (a.Trim().Length > 0) Recipients.Add(a.Trim()); } }
        public string CC { get; set; } = "";
        public bool Sent { get; private set; }
        public string SavedFile { get; private set; }

        private void Write(string how)
        {
            var sb = new StringBuilder();
            sb.AppendLine("X-Stub-Action: " + how);
            sb.AppendLine("To: " + To);
            if (CC.Length > 0) sb.AppendLine("Cc: " + CC);
            sb.AppendLine("Subject: " + Subject);
            foreach (var a in Attachments.List) sb.AppendLine("Attachment: " + a.PathName);
            sb.AppendLine();
            sb.AppendLine(Body.Length > 0 ? Body : HTMLBody);
            string folder = Microsoft.Office.Interop.Excel.X.OutFolder();
            SavedFile = Microsoft.Office.Interop.Excel.X.UniqueFile(folder, "mail-" + DateTime.Now.ToString("yyyyMMdd-HHmmss"), ".eml.txt");
            File.WriteAllText(SavedFile, sb.ToString());
        }
        public void Send() { Write("send"); Sent = true; }
        public void Display(object Modal = null) { Write("display"); }
        public void Save() { Write("save"); }
        public void Close(object SaveMode = null) { }
    }

    public class Recipients : IEnumerable
    {
        internal readonly List<Recipient> List = new List<Recipient>();
        public int Count => List.Count;
        [IndexerName("Item")] public Recipient this[object Index] => List[Convert.ToInt32(Index) - 1];
        public Recipient Add(string Name) { var r = new Recipient(Name); List.Add(r); return r; }
        /// <summary>True when every recipient looks like an e-mail address.</summary>
        public bool ResolveAll() => List.All(r => r.Resolve());
        public IEnumerator GetEnumerator() => List.ToList().GetEnumerator();
    }
    public class Recipient
    {
        internal Recipient(string n) { Name = n ?? ""; }
        public string Name { get; }
        public string Address => Name;
        public bool Resolved { get; private set; }
        public bool Resolve() { Resolved = System.Text.RegularExpressions.Regex.IsMatch(Name.Trim(), @"^[^@\s]+@[^@\s]+\.[^@\s]+$"); return Resolved; }
    }
    public class Attachments : IEnumerable
    {
        internal readonly List<Attachment> List = new List<Attachment>();
        public int Count => List.Count;
        [IndexerName("Item")] public Attachment this[object Index] => List[Convert.ToInt32(Index) - 1];
        public Attachment Add(object Source, object Type = null, object Position = null, object DisplayName = null)
        {
            var a = new Attachment(Convert.ToString(Source));
            List.Add(a);
            return a;
        }
        public IEnumerator GetEnumerator() => List.ToList().GetEnumerator();
    }
    public class Attachment
    {
        internal Attachment(string p) { PathName = p; }
        public string PathName { get; }
        public string FileName => Path.GetFileName(PathName.Replace('\\', '/'));
    }
}
