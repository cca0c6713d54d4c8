// Stand-in for the Office object model: the file of a PowerPoint presentation. Save/SaveAs/SaveCopyAs
// write plain XML (whatever the file name): <presentation> with its tags, page size and <slide>s; each
// slide has its tags, layout, transition, <shape>s (position, size, type, name, tags, fill/line,
// text as <p> paragraphs with font and alignment, table cells, picture file, the embedded Graph chart
// (datasheet cells, type, series, axes, legend, labels) or Excel chart (cells and series)) and its
// timeline <effect>s. Presentations.Open / Slides.InsertFromFile read it back; copies and duplicates
// go through the same form.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Microsoft.Office.Core;

namespace Microsoft.Office.Interop.PowerPoint
{
    internal static class PowerPointFile
    {
        private static readonly CultureInfo IC = CultureInfo.InvariantCulture;
        private static string F(float v) => v.ToString("0.###", IC);
        private static float Fl(XElement e, string a, float d = 0) => e.Attribute(a) == null ? d : float.Parse((string)e.Attribute(a), IC);
        private static int I(XElement e, string a, int d = 0) => e.Attribute(a) == null ? d : int.Parse((string)e.Attribute(a), IC);
        private static string S(XElement e, string a) => (string)e.Attribute(a) ?? "";

        internal static void Save(Presentation p, string path)
        {
            string dir = Path.GetDirectoryName(Path.GetFullPath(path));
            Directory.CreateDirectory(dir);
            var root = new XElement("presentation",
                new XAttribute("name", p.Name),
                new XAttribute("slideWidth", F(p.PageSetup.SlideWidth)), new XAttribute("slideHeight", F(p.PageSetup.SlideHeight)),
                TagsXml(p.Tags),
                p.Slides.List.Select(SlideXml));
            root.Save(path);
        }

        internal static void Load(Presentation p, string path)
        {
            XElement root;
            try { root = XElement.Load(path); }
            catch (Exception ex) { throw new System.Runtime.InteropServices.COMException("PowerPoint can't read " + path + ": " + ex.Message); }
            if (root.Name != "presentation") throw new System.Runtime.InteropServices.COMException("PowerPoint can't read " + path);
            p.PageSetup.SlideWidth = Fl(root, "slideWidth", 720);
            p.PageSetup.SlideHeight = Fl(root, "slideHeight", 540);
            ReadTags(p.Tags, root);
            foreach (var se in root.Elements("slide"))
            {
                var s = ReadSlide(se, p);
                p.Slides.List.Add(s);
            }
        }

        internal static Slide CloneSlide(Slide s, Presentation target) => ReadSlide(SlideXml(s), target ?? s.Pres);

        internal static Shape CloneShape(Shape s, Shapes owner)
        {
            var c = ReadShape(ShapeXml(s), owner, null);
            return c;
        }

        // ---- writing ----

        private static XElement TagsXml(Tags t) => new XElement("tags", t.List.Select(kv => new XElement("tag", new XAttribute("name", kv.Key), new XAttribute("value", kv.Value))));

        private static XElement SlideXml(Slide s)
        {
            var tr = s.SlideShowTransition;
            var e = new XElement("slide",
                new XAttribute("id", s.SlideID), new XAttribute("index", s.SlideIndex), new XAttribute("name", s.Name),
                new XAttribute("layout", s.Layout.ToString()),
                TagsXml(s.Tags),
                new XElement("transition", new XAttribute("hidden", tr.Hidden == MsoTriState.msoTrue), new XAttribute("advanceOnClick", tr.AdvanceOnClick != MsoTriState.msoFalse),
                    new XAttribute("advanceOnTime", tr.AdvanceOnTime != MsoTriState.msoFalse), new XAttribute("advanceTime", F(tr.AdvanceTime)), new XAttribute("entryEffect", tr.EntryEffect.ToString())),
                new XElement("background", new XAttribute("followMaster", s.FollowMasterBackground != MsoTriState.msoFalse), FillXml(s.BackgroundShape.Fill)),
                s.Shapes.List.Select(ShapeXml),
                new XElement("timeline", s.TimeLine.MainSequence.List.Select(ef => new XElement("effect",
                    new XAttribute("shape", ef.Shape?.Name ?? ""), new XAttribute("type", ef.EffectType.ToString()),
                    new XAttribute("trigger", ef.Timing.TriggerType.ToString()), new XAttribute("level", ef.EffectInformation.BuildByLevelEffect.ToString()),
                    new XAttribute("duration", F(ef.Timing.Duration)), new XAttribute("delay", F(ef.Timing.TriggerDelayTime)),
                    new XAttribute("exit", ef.Exit == MsoTriState.msoTrue)))));
            return e;
        }

        private static XElement FillXml(FillFormat f) => new XElement("fill",
            new XAttribute("visible", f.Visible != MsoTriState.msoFalse), new XAttribute("type", f.Type.ToString()),
            new XAttribute("foreColor", f.ForeColor.RGB), new XAttribute("foreScheme", (int)f.ForeColor.SchemeColor),
            new XAttribute("backColor", f.BackColor.RGB), new XAttribute("transparency", F(f.Transparency)));

        private static XElement ShapeXml(Shape s)
        {
            var e = new XElement("shape",
                new XAttribute("id", s.Id), new XAttribute("name", s.Name ?? ""), new XAttribute("type", s.Type.ToString()),
                new XAttribute("autoShapeType", s.AutoShapeType.ToString()),
                new XAttribute("left", F(s.Left)), new XAttribute("top", F(s.Top)), new XAttribute("width", F(s.Width)), new XAttribute("height", F(s.Height)),
                new XAttribute("rotation", F(s.Rotation)), new XAttribute("visible", s.Visible != MsoTriState.msoFalse),
                TagsXml(s.Tags), FillXml(s.Fill),
                new XElement("line", new XAttribute("visible", s.Line.Visible != MsoTriState.msoFalse), new XAttribute("color", s.Line.ForeColor.RGB), new XAttribute("weight", F(s.Line.Weight))));
            if (s.Placeholder != null) e.Add(new XAttribute("placeholder", s.Placeholder.Type.ToString()));
            if (s.PictureFile != null) e.Add(new XElement("picture", new XAttribute("file", s.PictureFile)));
            if (s.HasText)
            {
                var tf = s.TextFrame;
                e.Add(TextXml(s.Body, tf));
            }
            if (s.TableObj != null)
            {
                var t = s.TableObj;
                e.Add(new XElement("table", new XAttribute("rows", t.Grid.Count), new XAttribute("columns", t.ColWidths.Count),
                    new XAttribute("columnWidths", string.Join(" ", t.ColWidths.Select(F))), new XAttribute("rowHeights", string.Join(" ", t.RowHeights.Select(F))),
                    t.Grid.Select((row, r) => new XElement("row", row.Select((c, k) => new XElement("cell", new XAttribute("row", r + 1), new XAttribute("column", k + 1),
                        FillXml(c.Shape.Fill), TextXml(c.Shape.Body, c.Shape.TextFrame)))))));
            }
            if (s.OLE != null) e.Add(OleXml(s.OLE));
            if (s.Children != null) e.Add(new XElement("group", s.Children.Select(ShapeXml)));
            if (s.ActionSettings[PpMouseActivation.ppMouseClick].Action != PpActionType.ppActionNone)
            {
                var a = s.ActionSettings[PpMouseActivation.ppMouseClick];
                e.Add(new XElement("action", new XAttribute("type", a.Action.ToString()), new XAttribute("address", a.Hyperlink.Address), new XAttribute("subAddress", a.Hyperlink.SubAddress)));
            }
            return e;
        }

        private static XElement TextXml(TextBody b, TextFrame tf) => new XElement("text",
            new XAttribute("autoSize", tf.AutoSize.ToString()), new XAttribute("wordWrap", tf.WordWrap != MsoTriState.msoFalse),
            new XAttribute("verticalAnchor", tf.VerticalAnchor.ToString()), new XAttribute("horizontalAnchor", tf.HorizontalAnchor.ToString()),
            b.Paras.Select(p => new XElement("p",
                new XAttribute("font", p.Font.Name), new XAttribute("size", F(p.Font.Size)), new XAttribute("bold", p.Font.Bold != 0), new XAttribute("italic", p.Font.Italic != 0),
                new XAttribute("underline", p.Font.Underline != 0), new XAttribute("color", p.Font.ColorIsRgb ? p.Font.Rgb.ToString(IC) : "scheme:" + p.Font.SchemeColor),
                new XAttribute("superscript", p.Font.Superscript != 0), new XAttribute("subscript", p.Font.Subscript != 0),
                new XAttribute("align", ((PpParagraphAlignment)p.Format.Alignment).ToString()), new XAttribute("bullet", ((PpBulletType)p.Format.BulletType).ToString()),
                new XAttribute("bulletStyle", ((PpNumberedBulletStyle)p.Format.BulletStyle).ToString()), new XAttribute("indent", p.Format.IndentLevel),
                new XAttribute("spaceWithin", F(p.Format.SpaceWithin)), new XAttribute("direction", ((PpDirection)p.Format.TextDirection).ToString()),
                p.Text)));

        private static XElement OleXml(OLEFormat o)
        {
            var e = new XElement("ole", new XAttribute("progId", o.ProgID));
            if (o.Loaded is Graph.Chart gc) e.Add(GraphXml(gc));
            else if (o.Loaded is Excel.Workbook wb) e.Add(ExcelXml(wb));
            else if (o.Loaded is Word.Document wd) e.Add(new XElement("document", wd.Paras.Select(p => new XElement("p", p))));
            return e;
        }

        private static string Val(object o) => o == null ? "" : o is double d ? d.ToString("R", IC) : Convert.ToString(o, IC);
        private static object ParseVal(string s) => s.Length == 0 ? null : double.TryParse(s, NumberStyles.Float, IC, out double d) ? (object)d : s;

        private static XElement GraphXml(Graph.Chart c)
        {
            var ds = c.Application.DataSheet;
            var e = new XElement("graphChart",
                new XAttribute("chartType", c.ChartType.ToString()), new XAttribute("plotBy", c.Application.PlotBy.ToString()),
                new XAttribute("hasLegend", c.HasLegend), new XAttribute("legendPosition", Convert.ToString(c.Legend.Position)),
                new XAttribute("title", c.TitleText), new XAttribute("hasDataTable", c.HasDataTable),
                new XElement("datasheet",
                    new XAttribute("excludedRows", string.Join(" ", ds.ExcludedRows.OrderBy(x => x))), new XAttribute("excludedColumns", string.Join(" ", ds.ExcludedCols.OrderBy(x => x))),
                    ds.Cells_.OrderBy(kv => kv.Key).Select(kv => new XElement("cell", new XAttribute("row", (int)(kv.Key >> 20)), new XAttribute("column", (int)(kv.Key & 0xFFFFF)), Val(kv.Value)))),
                c.AllAxes.Select(a => new XElement("axis", new XAttribute("type", a.Type), new XAttribute("group", a.Group), new XAttribute("present", a.Present),
                    new XAttribute("title", a.TitleText), new XAttribute("min", Val(a.MinimumScale)), new XAttribute("max", Val(a.MaximumScale)),
                    new XAttribute("tickLabelPosition", Convert.ToString(a.TickLabelPosition)))));
            var sc = (Graph.SeriesCollection)c.SeriesCollection();
            int i = 1;
            foreach (Graph.Series s in sc)
            {
                var l = s.LabelsIfAny;
                e.Add(new XElement("series", new XAttribute("index", i++), new XAttribute("name", s.Name), new XAttribute("hasDataLabels", s.HasDataLabels),
                    new XAttribute("categories", string.Join("\t", s.CategoryList.Select(Val))), new XAttribute("values", string.Join("\t", s.ValueList.Select(Val))),
                    l == null ? null : new XAttribute("labels", string.Join("\t", Enumerable.Range(1, l.Count).Select(k => l[k].Text)))));
            }
            return e;
        }

        private static XElement ExcelXml(Excel.Workbook wb)
        {
            var e = new XElement("excelWorkbook");
            foreach (Excel.Worksheet ws in wb.Sheets)
            {
                var u = ws.UsedRange;
                var se = new XElement("sheet", new XAttribute("name", ws.Name));
                for (int r = u.R1; r <= u.R2; r++)
                    for (int c = u.C1; c <= u.C2; c++)
                    {
                        var cell = ws.Xl.Cell(r, c);
                        if (cell.IsEmpty()) continue;
                        se.Add(new XElement("cell", new XAttribute("row", r), new XAttribute("column", c),
                            cell.HasFormula ? new XAttribute("formula", "=" + cell.FormulaA1) : null, Val(Excel.Range.ToObject(cell))));
                    }
                e.Add(se);
            }
            var charts = new List<Excel.ChartObject>();
            if (wb.EmbeddedChart != null) charts.Add(wb.EmbeddedChart);
            foreach (Excel.Worksheet ws in wb.Sheets) charts.AddRange(ws.ChartObjectList);
            foreach (var co in charts)
            {
                var ch = co.Chart;
                e.Add(new XElement("excelChart", new XAttribute("embedded", co == wb.EmbeddedChart), new XAttribute("sheet", co.SheetObj?.Name ?? ""),
                    new XAttribute("chartType", Convert.ToString(ch.ChartType)), new XAttribute("title", ch.TitleText), new XAttribute("hasLegend", ch.HasLegend),
                    ch.SeriesList.Select(s => new XElement("series", new XAttribute("name", s.Name),
                        new XAttribute("source", s.SourceRange == null ? "" : s.SourceRange.Sheet.Name + "!" + s.SourceRange.Address(false, false)),
                        new XAttribute("categorySource", s.XRange == null ? "" : s.XRange.Sheet.Name + "!" + s.XRange.Address(false, false)),
                        new XAttribute("categories", string.Join("\t", s.CategoryList.Select(Val))), new XAttribute("values", string.Join("\t", s.ValueList.Select(Val)))))));
            }
            return e;
        }

        // ---- reading ----

        private static void ReadTags(Tags t, XElement e)
        {
            var te = e.Element("tags");
            if (te == null) return;
            foreach (var x in te.Elements("tag")) t.List.Add(new KeyValuePair<string, string>(S(x, "name"), S(x, "value")));
        }

        private static T En<T>(string s, T d) where T : struct => Enum.TryParse(s, out T v) ? v : d;

        private static Slide ReadSlide(XElement e, Presentation p)
        {
            var s = new Slide(p, p.NextSlideId++);
            if (e.Attribute("name") != null) s.Name = S(e, "name");
            s.LayoutValue = En(S(e, "layout"), PpSlideLayout.ppLayoutBlank);
            ReadTags(s.Tags, e);
            var tr = e.Element("transition");
            if (tr != null)
            {
                s.SlideShowTransition.Hidden = P.TS((bool)tr.Attribute("hidden"));
                s.SlideShowTransition.AdvanceOnClick = P.TS((bool?)tr.Attribute("advanceOnClick") ?? true);
                s.SlideShowTransition.AdvanceOnTime = P.TS((bool?)tr.Attribute("advanceOnTime") ?? false);
                s.SlideShowTransition.AdvanceTime = Fl(tr, "advanceTime");
                s.SlideShowTransition.EntryEffect = En(S(tr, "entryEffect"), PpEntryEffect.ppEffectNone);
            }
            var bg = e.Element("background");
            if (bg != null)
            {
                s.FollowMasterBackground = P.TS((bool?)bg.Attribute("followMaster") ?? true);
                if (bg.Element("fill") != null) ReadFill(s.BackgroundShape.Fill, bg.Element("fill"));
            }
            foreach (var se in e.Elements("shape")) s.Shapes.Add(ReadShape(se, s.Shapes, null), "Shape");
            s.Shapes.NextId = s.Shapes.List.Count == 0 ? 2 : s.Shapes.List.Max(x => x.Id) + 1;
            var tl = e.Element("timeline");
            if (tl != null)
                foreach (var x in tl.Elements("effect"))
                {
                    var sh = s.Shapes.List.FirstOrDefault(z => z.Name == S(x, "shape"));
                    var ef = s.TimeLine.MainSequence.AddEffect(sh, En(S(x, "type"), MsoAnimEffect.msoAnimEffectAppear), En(S(x, "level"), MsoAnimateByLevel.msoAnimateLevelNone),
                        En(S(x, "trigger"), MsoAnimTriggerType.msoAnimTriggerOnPageClick));
                    ef.Timing.Duration = Fl(x, "duration", 0.5f);
                    ef.Timing.TriggerDelayTime = Fl(x, "delay");
                    ef.Exit = P.TS((bool?)x.Attribute("exit") ?? false);
                }
            return s;
        }

        private static void ReadFill(FillFormat f, XElement x)
        {
            f.Visible = P.TS((bool?)x.Attribute("visible") ?? true);
            f.Type = En(S(x, "type"), MsoFillType.msoFillSolid);
            f.ForeColor.RGB = I(x, "foreColor");
            int sc = I(x, "foreScheme");
            if (sc != 0) f.ForeColor.SchemeColor = (PpColorSchemeIndex)sc;
            f.BackColor.RGB = I(x, "backColor");
            f.Transparency = Fl(x, "transparency");
        }

        private static Shape ReadShape(XElement e, Shapes owner, Shape parent)
        {
            var s = new Shape(owner, S(e, "name"), En(S(e, "type"), MsoShapeType.msoAutoShape))
            {
                AutoShapeType = En(S(e, "autoShapeType"), MsoAutoShapeType.msoShapeRectangle),
                Left = Fl(e, "left"), Top = Fl(e, "top"), Width = Fl(e, "width"), Height = Fl(e, "height"), Rotation = Fl(e, "rotation"),
                Visible = P.TS((bool?)e.Attribute("visible") ?? true)
            };
            s.Id = I(e, "id");
            ReadTags(s.Tags, e);
            if (e.Element("fill") != null) ReadFill(s.Fill, e.Element("fill"));
            var le = e.Element("line");
            if (le != null) { s.Line.Visible = P.TS((bool?)le.Attribute("visible") ?? true); s.Line.ForeColor.RGB = I(le, "color"); s.Line.Weight = Fl(le, "weight", 0.75f); }
            if (e.Attribute("placeholder") != null) s.Placeholder = new PlaceholderFormat(En(S(e, "placeholder"), PpPlaceholderType.ppPlaceholderBody));
            if (e.Element("picture") != null) s.PictureFile = S(e.Element("picture"), "file");
            if (e.Element("text") != null) { s.HasText = true; ReadText(s, e.Element("text")); }
            var te = e.Element("table");
            if (te != null)
            {
                var t = new Table(s, I(te, "rows"), I(te, "columns"));
                var cw = S(te, "columnWidths").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                for (int i = 0; i < cw.Length && i < t.ColWidths.Count; i++) t.ColWidths[i] = float.Parse(cw[i], IC);
                var rh = S(te, "rowHeights").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                for (int i = 0; i < rh.Length && i < t.RowHeights.Count; i++) t.RowHeights[i] = float.Parse(rh[i], IC);
                foreach (var ce in te.Elements("row").SelectMany(r => r.Elements("cell")))
                {
                    var cell = t.Cell(I(ce, "row"), I(ce, "column"));
                    if (ce.Element("fill") != null) ReadFill(cell.Shape.Fill, ce.Element("fill"));
                    if (ce.Element("text") != null) ReadText(cell.Shape, ce.Element("text"));
                }
                s.TableObj = t;
            }
            var oe = e.Element("ole");
            if (oe != null)
            {
                s.OLE = new OLEFormat(s, S(oe, "progId"), "");
                if (oe.Element("graphChart") != null) s.OLE.Loaded = ReadGraph(oe.Element("graphChart"));
                else if (oe.Element("excelWorkbook") != null) s.OLE.Loaded = ReadExcel(oe.Element("excelWorkbook"));
                else if (oe.Element("document") != null)
                {
                    var d = new Word.Application().Documents.Add();
                    d.Paras.Clear();
                    d.Paras.AddRange(oe.Element("document").Elements("p").Select(p => p.Value));
                    s.OLE.Loaded = d;
                }
            }
            var ge = e.Element("group");
            if (ge != null) s.Children = ge.Elements("shape").Select(x => ReadShape(x, owner, s)).ToList();
            var ae = e.Element("action");
            if (ae != null)
            {
                var a = s.ActionSettings[PpMouseActivation.ppMouseClick];
                a.Action = En(S(ae, "type"), PpActionType.ppActionNone);
                a.Hyperlink.Address = S(ae, "address"); a.Hyperlink.SubAddress = S(ae, "subAddress");
            }
            return s;
        }

        private static void ReadText(Shape s, XElement te)
        {
            var tf = s.TextFrame;
            tf.AutoSize = En(S(te, "autoSize"), PpAutoSize.ppAutoSizeNone);
            tf.WordWrap = P.TS((bool?)te.Attribute("wordWrap") ?? true);
            tf.VerticalAnchor = En(S(te, "verticalAnchor"), MsoVerticalAnchor.msoAnchorTop);
            tf.HorizontalAnchor = En(S(te, "horizontalAnchor"), MsoHorizontalAnchor.msoAnchorNone);
            var paras = new List<Para>();
            foreach (var p in te.Elements("p"))
            {
                var para = new Para { Text = p.Value };
                para.Font.Name = S(p, "font"); para.Font.Size = Fl(p, "size", 18);
                para.Font.Bold = (bool?)p.Attribute("bold") == true ? -1 : 0;
                para.Font.Italic = (bool?)p.Attribute("italic") == true ? -1 : 0;
                para.Font.Underline = (bool?)p.Attribute("underline") == true ? -1 : 0;
                para.Font.Superscript = (bool?)p.Attribute("superscript") == true ? -1 : 0;
                para.Font.Subscript = (bool?)p.Attribute("subscript") == true ? -1 : 0;
                string col = S(p, "color");
                if (col.StartsWith("scheme:")) { para.Font.SchemeColor = int.Parse(col.Substring(7), IC); para.Font.ColorIsRgb = false; }
                else if (col.Length > 0) { para.Font.Rgb = int.Parse(col, IC); para.Font.ColorIsRgb = true; }
                para.Format.Alignment = (int)En(S(p, "align"), PpParagraphAlignment.ppAlignLeft);
                para.Format.BulletType = (int)En(S(p, "bullet"), PpBulletType.ppBulletNone);
                para.Format.BulletVisible = para.Format.BulletType != 0 ? -1 : 0;
                para.Format.BulletStyle = (int)En(S(p, "bulletStyle"), PpNumberedBulletStyle.ppBulletArabicPeriod);
                para.Format.IndentLevel = I(p, "indent", 1);
                para.Format.SpaceWithin = Fl(p, "spaceWithin", 1);
                para.Format.TextDirection = (int)En(S(p, "direction"), PpDirection.ppDirectionLeftToRight);
                paras.Add(para);
            }
            if (paras.Count > 0) s.Body.Paras = paras;
        }

        private static Graph.Chart ReadGraph(XElement e)
        {
            var c = new Graph.Chart();
            var ds = c.Application.DataSheet;
            ds.Cells_.Clear();
            c.ChartType = En(S(e, "chartType"), Graph.XlChartType.xlColumnClustered);
            c.Application.PlotBy = En(S(e, "plotBy"), Graph.XlRowCol.xlRows);
            c.HasLegend = (bool?)e.Attribute("hasLegend") ?? true;
            if (Enum.TryParse(S(e, "legendPosition"), out Graph.XlLegendPosition lp)) c.Legend.Position = lp;
            if (S(e, "title").Length > 0) c.ChartTitle.Text = S(e, "title");
            c.HasDataTable = (bool?)e.Attribute("hasDataTable") ?? false;
            var dse = e.Element("datasheet");
            if (dse != null)
            {
                foreach (var x in S(dse, "excludedRows").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries)) ds.ExcludedRows.Add(int.Parse(x, IC));
                foreach (var x in S(dse, "excludedColumns").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries)) ds.ExcludedCols.Add(int.Parse(x, IC));
                foreach (var x in dse.Elements("cell")) ds.Cells_[Graph.DataSheet.Key(I(x, "row"), I(x, "column"))] = ParseVal(x.Value);
            }
            foreach (var a in e.Elements("axis"))
            {
                var ax = c.GetAxis(I(a, "type"), I(a, "group", 1));
                ax.Present = (bool?)a.Attribute("present") ?? true;
                if (S(a, "title").Length > 0) ax.AxisTitle.Text = S(a, "title");
            }
            foreach (var se in e.Elements("series"))
            {
                int idx = I(se, "index");
                if ((bool?)se.Attribute("hasDataLabels") == true && idx <= c.SeriesKeys().Count)
                {
                    var s = c.SeriesAt(idx);
                    var l = (Graph.DataLabels)s.DataLabels();
                    var parts = S(se, "labels").Split('\t');
                    for (int k = 0; k < parts.Length && se.Attribute("labels") != null; k++) if (parts[k] != l[k + 1].Text) l[k + 1].Text = parts[k];
                }
            }
            return c;
        }

        private static Excel.Workbook ReadExcel(XElement e)
        {
            var app = new Excel.Application();
            var wb = app.Workbooks.Add(null);
            var sheets = e.Elements("sheet").ToList();
            for (int i = 0; i < sheets.Count; i++)
            {
                var ws = i < wb.Sheets.Count ? wb.Sheets[i + 1] : (Excel.Worksheet)wb.Sheets.Add(null, wb.Sheets[wb.Sheets.Count]);
                ws.Name = S(sheets[i], "name");
                foreach (var c in sheets[i].Elements("cell"))
                {
                    string f = S(c, "formula");
                    Excel.Range.PutTyped(ws.Xl.Cell(I(c, "row"), I(c, "column")), f.Length > 0 ? (object)f : ParseVal(c.Value) ?? "");
                }
            }
            while (wb.Sheets.Count > Math.Max(1, sheets.Count)) wb.Sheets[wb.Sheets.Count].Delete();
            foreach (var ce in e.Elements("excelChart"))
            {
                var ws = wb.Sheets.List.FirstOrDefault(x => x.Name == S(ce, "sheet")) ?? wb.Sheets[1];
                var co = new Excel.ChartObject(ws) { Name = "Chart 1", Width = 480, Height = 288 };
                co.Chart.ChartType = int.TryParse(S(ce, "chartType"), out int ct) ? ct : (int)Enum.Parse(typeof(Excel.XlChartType), S(ce, "chartType"));
                if (S(ce, "title").Length > 0) co.Chart.ChartTitle.Text = S(ce, "title");
                co.Chart.HasLegend = (bool?)ce.Attribute("hasLegend") ?? true;
                foreach (var se in ce.Elements("series"))
                {
                    var s = ((Excel.SeriesCollection)co.Chart.SeriesCollection()).NewSeries();
                    s.Name = S(se, "name");
                    if (S(se, "source").Length > 0) s.Values = "=" + S(se, "source"); else s.ValuesLiteral = S(se, "values").Split('\t').Select(ParseVal).ToArray();
                    if (S(se, "categorySource").Length > 0) s.XValues = "=" + S(se, "categorySource");
                }
                if ((bool?)ce.Attribute("embedded") == true) { wb.EmbeddedChart = co; wb.ActiveChart = co.Chart; }
                else ws.ChartObjectList.Add(co);
            }
            return wb;
        }
    }
}
