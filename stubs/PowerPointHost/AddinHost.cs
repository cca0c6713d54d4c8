// Stand-in for PowerPoint's side of a COM add-in: it creates the (stand-in) PowerPoint Application,
// makes the add-in class named by its ProgId (TurningPoint.Connect, from TurningPoint.dll beside this
// program) and calls it as PowerPoint does: OnConnection, OnAddInsUpdate, GetCustomUI, the ribbon's
// onLoad, CTPFactoryAvailable, OnStartupComplete; at the end OnBeginShutdown and OnDisconnection.
// Ribbon callbacks are called by name (case-insensitive, as Office matches them) with a RibbonControl
// whose Id is the control's id. Execute() carries out one typed command (see Help). WindowActivation
// stands in for the desktop's window manager (a shown window becomes the active one).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Xml.Linq;
using Extensibility;
using Microsoft.Office.Core;
using PowerPoint = Microsoft.Office.Interop.PowerPoint;

namespace PowerPointHost
{
    /// <summary>One control of the add-in's ribbon markup.</summary>
    public class RibbonNode
    {
        public string Kind, Id, Label;
        public XElement Element;
        public RibbonNode Parent;
        public readonly List<RibbonNode> Children = new List<RibbonNode>();
        public string Attr(string name) => (string)Element.Attribute(name);
    }

    /// <summary>
    /// Stands in for the window manager of a desktop (Xvfb has none): a window that is shown becomes the
    /// active one, as on Windows before anything else reaches it. When Mono shows a form (its FormAdded),
    /// the window is named in the root window's _NET_ACTIVE_WINDOW, as a window manager does (Form.ActiveForm,
    /// the last window's Deactivate), and the form gets its WM_ACTIVATE first thing (its Activated).
    /// </summary>
    public class WindowActivation
    {
        [DllImport("libX11")] private static extern IntPtr XOpenDisplay(IntPtr name);
        [DllImport("libX11")] private static extern IntPtr XDefaultRootWindow(IntPtr display);
        [DllImport("libX11")] private static extern IntPtr XInternAtom(IntPtr display, string name, bool onlyIfExists);
        [DllImport("libX11")] private static extern int XChangeProperty(IntPtr display, IntPtr w, IntPtr property, IntPtr type, int format, int mode, ref IntPtr data, int count);
        [DllImport("libX11")] private static extern int XWarpPointer(IntPtr display, IntPtr src, IntPtr dest, int srcX, int srcY, uint srcWidth, uint srcHeight, int destX, int destY);
        [DllImport("libX11")] private static extern int XSync(IntPtr display, bool discard);
        private const int XA_WINDOW = 33, WM_ACTIVATE = 6, WA_ACTIVE = 1;
        private readonly IntPtr display = XOpenDisplay(IntPtr.Zero);
        private readonly HashSet<Form> shown = new HashSet<Form>();

        public WindowActivation()
        {
            typeof(Application).GetEvent("FormAdded", BindingFlags.Static | BindingFlags.NonPublic).GetAddMethod(true)
                .Invoke(null, new object[] { new EventHandler((s, e) => Activate((Form)s)) });
            // The pointer rests in the screen's corner, off the windows (Xvfb puts it at the centre, over
            // the dialogs, where an active window's LinkLabel without link areas throws on Mono's mouse move).
            var screen = Screen.PrimaryScreen.Bounds;
            XWarpPointer(display, IntPtr.Zero, XDefaultRootWindow(display), 0, 0, 0, 0, screen.Right - 1, screen.Bottom - 1);
            XSync(display, false);
        }

        private void Activate(Form f)
        {
            // Once each time it is shown (Mono also reports a form when it becomes active).
            shown.RemoveWhere(x => !x.Visible);
            if (!f.Visible || !shown.Add(f)) return;
            IntPtr w = f.Handle;
            XChangeProperty(display, XDefaultRootWindow(display), XInternAtom(display, "_NET_ACTIVE_WINDOW", false), (IntPtr)XA_WINDOW, 32, 0, ref w, 1);
            XSync(display, false);
            f.BeginInvoke(new Action(() =>
            {
                var m = Message.Create(f.Handle, WM_ACTIVATE, (IntPtr)WA_ACTIVE, IntPtr.Zero);
                f.WindowTarget.OnMessage(ref m);
            }));
        }
    }

    public class AddinHost
    {
        public const string AddinProgId = "TurningPoint.Connect";
        public PowerPoint.Application App { get; private set; }
        public object Addin { get; private set; }
        public CTPFactory TaskPanes { get; private set; }
        public RibbonUI Ribbon { get; private set; }
        public string CustomUI { get; private set; }
        public RibbonNode RibbonRoot { get; private set; }
        public TextWriter Out = Console.Out;

        /// <summary>Starts PowerPoint with the add-in, in PowerPoint's order of calls.</summary>
        public void Start(string addinFolder = null)
        {
            new WindowActivation();
            App = new PowerPoint.Application();
            Addin = CreateAddin(addinFolder ?? AppDomain.CurrentDomain.BaseDirectory);
            var ext = (IDTExtensibility2)Addin;
            Array custom = new object[0];
            ext.OnConnection(App, ext_ConnectMode.ext_cm_Startup, null, ref custom);
            ext.OnAddInsUpdate(ref custom);
            if (Addin is IRibbonExtensibility rx)
            {
                CustomUI = rx.GetCustomUI("Microsoft.PowerPoint.Presentation");
                RibbonRoot = ParseRibbon(CustomUI);
                Ribbon = new RibbonUI();
                string onLoad = RibbonRoot.Attr("onLoad");
                if (!string.IsNullOrEmpty(onLoad)) Callback(onLoad, Ribbon);
            }
            if (Addin is ICustomTaskPaneConsumer tpc)
            {
                TaskPanes = new CTPFactory { Application = App };
                tpc.CTPFactoryAvailable(TaskPanes);
            }
            ext.OnStartupComplete(ref custom);
        }

        /// <summary>Closes PowerPoint: the add-in is told (the presentations are left as they are).</summary>
        public void Quit()
        {
            if (Addin == null) return;
            var ext = (IDTExtensibility2)Addin;
            Array custom = new object[0];
            ext.OnBeginShutdown(ref custom);
            ext.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, ref custom);
            Addin = null;
        }

        private static object CreateAddin(string folder)
        {
            string dll = Path.Combine(folder, "TurningPoint.dll");
            var asm = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(a => a.GetName().Name == "TurningPoint")
                      ?? Assembly.LoadFrom(dll);
            Type t;
            try { t = asm.GetTypes().FirstOrDefault(IsAddin); }
            catch (ReflectionTypeLoadException e) { t = e.Types.Where(x => x != null).FirstOrDefault(IsAddin); }
            if (t == null) throw new InvalidOperationException("No class with ProgId " + AddinProgId + " in " + dll);
            return Activator.CreateInstance(t);
        }

        private static bool IsAddin(Type t) =>
            t.FullName == AddinProgId ||
            t.GetCustomAttributes(typeof(System.Runtime.InteropServices.ProgIdAttribute), false)
             .Cast<System.Runtime.InteropServices.ProgIdAttribute>().Any(a => a.Value == AddinProgId);

        // ---- ribbon --------------------------------------------------------------------------------------

        private static RibbonNode ParseRibbon(string xml)
        {
            var doc = XDocument.Parse(xml);
            return Node(doc.Root, null);
        }

        private static RibbonNode Node(XElement e, RibbonNode parent)
        {
            var n = new RibbonNode { Kind = e.Name.LocalName, Id = (string)e.Attribute("id"), Label = (string)e.Attribute("label"), Element = e, Parent = parent };
            foreach (var c in e.Elements()) n.Children.Add(Node(c, n));
            return n;
        }

        public IEnumerable<RibbonNode> AllControls(RibbonNode n = null)
        {
            n = n ?? RibbonRoot;
            if (n == null) yield break;
            foreach (var c in n.Children)
            {
                yield return c;
                foreach (var d in AllControls(c)) yield return d;
            }
        }

        public RibbonNode Find(string id) =>
            AllControls().FirstOrDefault(c => string.Equals(c.Id, id, StringComparison.OrdinalIgnoreCase));

        /// <summary>Calls an add-in callback by name, as Office does (case-insensitive).</summary>
        public object Callback(string name, params object[] args)
        {
            var m = Addin.GetType().GetMethods(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic)
                .FirstOrDefault(x => string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase) && x.GetParameters().Length == args.Length);
            if (m == null) throw new MissingMethodException("The add-in has no callback " + name + " with " + args.Length + " argument(s)");
            try { return m.Invoke(Addin, args); }
            catch (TargetInvocationException e) { System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(e.InnerException).Throw(); throw; }
        }

        /// <summary>A control's label: its label attribute, or its getLabel callback.</summary>
        public string LabelOf(RibbonNode n)
        {
            if (n.Label != null) return n.Label;
            string g = n.Attr("getLabel");
            if (g != null) return Convert.ToString(Callback(g, new RibbonControl(n.Id)));
            return n.Id;
        }

        public bool VisibleOf(RibbonNode n)
        {
            string g = n.Attr("getVisible");
            if (g != null) return Convert.ToBoolean(Callback(g, new RibbonControl(n.Id)));
            return (n.Attr("visible") ?? "true") != "false" && n.Attr("visible") != "0";
        }

        /// <summary>The items of a dropDown (getItemCount/getItemLabel) and its selected index.</summary>
        public List<string> DropDownItems(RibbonNode n, out int selected)
        {
            var items = new List<string>();
            var ctl = new RibbonControl(n.Id);
            int count = Convert.ToInt32(Callback(n.Attr("getItemCount"), ctl));
            for (int i = 0; i < count; i++) items.Add(Convert.ToString(Callback(n.Attr("getItemLabel"), ctl, i)));
            selected = n.Attr("getSelectedItemIndex") != null ? Convert.ToInt32(Callback(n.Attr("getSelectedItemIndex"), ctl)) : -1;
            return items;
        }

        /// <summary>Presses a ribbon control by id (or by its onAction's name): its onAction is called as Office calls it.</summary>
        public void Press(string id, string argument = null)
        {
            // A control id, or the name of a control's onAction callback (Office matches those without regard to case).
            var n = Find(id) ?? AllControls().FirstOrDefault(c => string.Equals(c.Attr("onAction"), id, StringComparison.OrdinalIgnoreCase));
            // Or any public control*(IRibbonControl) callback of the add-in, even one no control names.
            if (n == null && id.StartsWith("control", StringComparison.OrdinalIgnoreCase) && Addin.GetType().GetMethods().Any(m =>
                    string.Equals(m.Name, id, StringComparison.OrdinalIgnoreCase) && m.GetParameters().Select(p => p.ParameterType).SequenceEqual(new[] { typeof(IRibbonControl) })))
            {
                Callback(id, new RibbonControl(id));
                return;
            }
            if (n == null) throw new ArgumentException("No ribbon control with id or callback " + id);
            string action = n.Attr("onAction") ?? throw new ArgumentException("Control " + n.Id + " has no onAction");
            var ctl = new RibbonControl(n.Id);
            switch (n.Kind)
            {
                case "dropDown":
                case "comboBox":
                    int index = int.Parse(argument ?? "0");
                    Callback(action, ctl, n.Id + "_" + index, index);
                    break;
                case "checkBox":
                case "toggleButton":
                    Callback(action, ctl, argument == null || argument == "1" || argument.Equals("true", StringComparison.OrdinalIgnoreCase));
                    break;
                default:
                    Callback(action, ctl);
                    break;
            }
        }

        // ---- presentation views --------------------------------------------------------------------------

        public PowerPoint.Presentation Active => App.Presentations.Count > 0 ? App.ActivePresentation : null;

        public static string TextOf(PowerPoint.Shape s)
        {
            try { return s.HasTextFrame == MsoTriState.msoTrue ? s.TextFrame.TextRange.Text : ""; }
            catch { return ""; }
        }

        public static string TagsOf(PowerPoint.Tags t)
        {
            var l = new List<string>();
            for (int i = 1; i <= t.Count; i++) l.Add(t.Name(i) + "=" + t.Value(i));
            return string.Join("; ", l);
        }

        private static string Short(string s, int n = 60)
        {
            s = (s ?? "").Replace("\r", " | ").Replace("\n", " | ").Replace("\v", " | ");
            return s.Length > n ? s.Substring(0, n) + "..." : s;
        }

        public void PrintRibbon(RibbonNode n = null, string indent = "")
        {
            n = n ?? RibbonRoot;
            foreach (var c in n.Children)
            {
                if (c.Kind == "menuSeparator") { Out.WriteLine(indent + "----"); continue; }
                bool container = c.Kind == "ribbon" || c.Kind == "tabs";
                if (!container)
                {
                    string visible = VisibleOf(c) ? "" : " (hidden)";
                    string act = c.Attr("onAction") != null ? "  -> " + c.Attr("onAction") : "";
                    Out.WriteLine(indent + LabelOf(c) + "  [" + c.Id + "]" + act + visible);
                }
                PrintRibbon(c, container ? indent : indent + "  ");
            }
        }

        public void PrintSlides()
        {
            var p = Active;
            if (p == null) { Out.WriteLine("(no presentation)"); return; }
            Out.WriteLine(p.Name + ": " + p.Slides.Count + " slide(s)");
            for (int i = 1; i <= p.Slides.Count; i++)
            {
                var s = p.Slides[i];
                string title = "";
                foreach (PowerPoint.Shape sh in s.Shapes) { title = TextOf(sh); if (title != "") break; }
                Out.WriteLine("  " + i + ": SlideType=" + s.Tags["SlideType"] + " shapes=" + s.Shapes.Count + " \"" + Short(title) + "\"");
            }
        }

        public void PrintSlide(int index)
        {
            var s = Active.Slides[index];
            Out.WriteLine("slide " + index + " tags: " + TagsOf(s.Tags));
            foreach (PowerPoint.Shape sh in s.Shapes)
                Out.WriteLine("  shape " + sh.Name + " \"" + Short(TextOf(sh)) + "\" tags: " + Short(TagsOf(sh.Tags), 200));
        }

        public void PrintPanes()
        {
            if (TaskPanes == null) { Out.WriteLine("(no task-pane factory)"); return; }
            int i = 1;
            foreach (var p in TaskPanes.Panes)
                Out.WriteLine("  pane" + i++ + ": \"" + p.Title + "\" " + (p.Visible ? "visible" : "hidden") + " " + p.ContentControl?.GetType().FullName);
        }

        // ---- commands ------------------------------------------------------------------------------------

        public const string Help =
@"commands:
  ribbon                      the ribbon's controls by label [id] -> callback
  press <id|callback> [arg]   call the control's onAction (arg: dropDown index, checkBox true/false)
  new | new presentation      a new presentation          open <file>   open a saved presentation
  select slide <n> | select none                          slides | slide <n>   show slides / one slide
  show start | show next | show end                       save <file>   save the presentation
  rightclick                  the slide context menu event
  picture <file> [l t w h]    insert a picture on the slide being edited
  panes | pane<n> show|hide   task panes                  forms        open windows
  controls <target>           controls of dialog | pane<n> | form<n>
  click <target> <name|text>  set <target> <name|text> <value>   close <target>
                              (click: also a toolbar button by name or tooltip; set: a list's item, a tree's node)
  wait <ms>                   let timers run              running      commands still waiting for a dialog
  echo <text>                 quit";

        /// <summary>Carries out one typed command; false for quit.</summary>
        public bool Execute(string line)
        {
            line = (line ?? "").Trim();
            if (line == "" || line.StartsWith("#")) return true;
            var w = line.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            string cmd = w[0].ToLowerInvariant();
            string rest = line.Substring(w[0].Length).Trim();
            switch (cmd)
            {
                case "help": Out.WriteLine(Help); break;
                case "ribbon": PrintRibbon(); break;
                case "press": Press(w[1], w.Length > 2 ? w[2] : null); break;
                case "new": App.Presentations.Add(); break;
                case "open": App.Presentations.Open(rest); break;
                case "select":
                    if (w.Length > 1 && w[1].ToLowerInvariant() == "none") App.ActiveWindow.Selection.Unselect();
                    else App.ActiveWindow.View.GotoSlide(int.Parse(w[w.Length - 1]));
                    break;
                case "slides": PrintSlides(); break;
                case "slide": PrintSlide(int.Parse(w[1])); break;
                case "show":
                    if ((w.Length > 1 ? w[1].ToLowerInvariant() : "start") != "start" && App.SlideShowWindows.Count == 0) { Out.WriteLine("(no slide show running)"); break; }
                    switch (w.Length > 1 ? w[1].ToLowerInvariant() : "start")
                    {
                        case "start": Active.SlideShowSettings.Run(); break;
                        case "next": App.SlideShowWindows[1].View.Next(); break;
                        case "end": App.SlideShowWindows[1].View.Exit(); break;
                    }
                    break;
                case "save": Active.SaveAs(rest); Out.WriteLine("saved " + rest); break;
                case "rightclick": App.RaiseWindowBeforeRightClick(); break;
                case "picture":
                    // PowerPoint's Insert > Picture on the slide being edited: picture <file> [left top width height].
                    var pw = w.Skip(2).Select(x => float.Parse(x, System.Globalization.CultureInfo.InvariantCulture)).ToArray();
                    ((PowerPoint.Slide)App.ActiveWindow.View.Slide).Shapes.AddPicture(w[1], MsoTriState.msoFalse, MsoTriState.msoTrue,
                        pw.Length > 0 ? pw[0] : 100, pw.Length > 1 ? pw[1] : 100, pw.Length > 2 ? pw[2] : -1, pw.Length > 3 ? pw[3] : -1);
                    break;
                case "panes": PrintPanes(); break;
                case "forms":
                    int k = 1;
                    foreach (var f in Forms())
                    {
                        // A message box shows its text itself (no label control): the text is read from it.
                        var msg = f.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic)?.GetValue(f) as string;
                        Out.WriteLine("  form" + k++ + ": " + f.GetType().FullName + " \"" + f.Text + "\"" + (f.Modal ? " (dialog)" : "") + (msg != null ? ": " + Short(msg, 400) : ""));
                    }
                    break;
                case "controls": PrintControls(Target(w[1]), "  "); break;
                case "click": Click(Target(w[1]), string.Join(" ", w.Skip(2))); break;
                case "set":
                    // The value is the rest of the line as typed (list items may hold double spaces).
                    var m = System.Text.RegularExpressions.Regex.Match(line, @"^\S+\s+\S+\s+\S+\s?(.*)$");
                    SetValue(Target(w[1]), w[2], m.Groups[1].Value);
                    break;
                case "close": ((Control)Target(w[1])).FindForm()?.Close(); break;
                case "wait":
                    var until = DateTime.Now.AddMilliseconds(int.Parse(w[1]));
                    while (DateTime.Now < until) { Application.DoEvents(); System.Threading.Thread.Sleep(20); }
                    break;
                case "echo": Out.WriteLine(rest); break;
                case "quit": Quit(); return false;
                default:
                    if (cmd.StartsWith("pane") && w.Length > 1)
                    {
                        var pane = TaskPanes.Panes[int.Parse(cmd.Substring(4)) - 1];
                        pane.Visible = w[1].ToLowerInvariant() != "hide";
                        break;
                    }
                    Out.WriteLine("unknown command: " + line + " (help lists the commands)");
                    break;
            }
            return true;
        }

        // ---- windows the add-in opens --------------------------------------------------------------------

        /// <summary>Host window, hidden by the host: not listed.</summary>
        public Form HostWindow;

        public List<Form> Forms() =>
            Application.OpenForms.Cast<Form>().Where(f => f != HostWindow && f.Visible).ToList();

        /// <summary>dialog (the newest open window), form&lt;n&gt; or pane&lt;n&gt; (a task pane's control).</summary>
        public Control Target(string name)
        {
            name = name.ToLowerInvariant();
            if (name.StartsWith("pane")) return (Control)TaskPanes.Panes[int.Parse(name.Substring(4)) - 1].ContentControl;
            var forms = Forms();
            if (name.StartsWith("form")) return forms[int.Parse(name.Substring(4)) - 1];
            if (forms.Count == 0) throw new InvalidOperationException("no open window");
            return forms.LastOrDefault(f => f.Modal) ?? forms.Last();
        }

        private static IEnumerable<Control> All(Control c)
        {
            foreach (Control x in c.Controls)
            {
                yield return x;
                foreach (var y in All(x)) yield return y;
            }
        }

        private static string Plain(string s) => (s ?? "").Replace("&", "").Trim();

        private static Control FindControl(Control root, string key)
        {
            var all = All(root).ToList();
            return all.FirstOrDefault(c => string.Equals(c.Name, key, StringComparison.OrdinalIgnoreCase))
                ?? all.FirstOrDefault(c => string.Equals(Plain(c.Text), Plain(key), StringComparison.OrdinalIgnoreCase))
                ?? all.FirstOrDefault(c => string.Equals(c.GetType().Name, key, StringComparison.OrdinalIgnoreCase))
                ?? throw new ArgumentException("no control " + key + " in " + root.Name);
        }

        private void PrintControls(Control root, string indent)
        {
            foreach (Control c in root.Controls)
            {
                string value = c is CheckBox cb ? " checked=" + cb.Checked : c is RadioButton rb ? " checked=" + rb.Checked
                    : c is ComboBox co ? " items=" + string.Join("|", co.Items.Cast<object>().Select(o => co.GetItemText(o)))
                    : c is ListBox lb ? " items=" + string.Join("|", lb.Items.Cast<object>().Select(o => lb.GetItemText(o)))
                    : c is ListView lv ? " items=" + string.Join("|", lv.Items.Cast<ListViewItem>().Select(i => i.Text))
                    : c is TreeView tv ? " nodes=" + string.Join("|", Nodes(tv.Nodes).Select(n => n.Text))
                    : c is ToolBar tb ? " buttons=" + string.Join("|", tb.Buttons.Cast<ToolBarButton>().Select(b => b.Name + " \"" + b.ToolTipText + "\""))
                    : c is LinkLabel ll ? " links=" + string.Join("|", Links(ll).Select(k => k.Value)) : "";
                Out.WriteLine(indent + c.GetType().Name + " " + c.Name + " \"" + Short(c.Text, 40) + "\"" + (c.Visible ? "" : " (hidden)") + (c.Enabled ? "" : " (disabled)") + value);
                PrintControls(c, indent + "  ");
            }
        }

        /// <summary>The links of a LinkLabel with the text each covers.</summary>
        private static IEnumerable<KeyValuePair<LinkLabel.Link, string>> Links(LinkLabel l) =>
            l.Links.Cast<LinkLabel.Link>().Where(k => k.Start + k.Length <= l.Text.Length)
                .Select(k => new KeyValuePair<LinkLabel.Link, string>(k, l.Text.Substring(k.Start, k.Length)));

        /// <summary>The nodes of a tree, each before its children.</summary>
        private static IEnumerable<TreeNode> Nodes(TreeNodeCollection nodes) =>
            nodes.Cast<TreeNode>().SelectMany(n => new[] { n }.Concat(Nodes(n.Nodes)));

        private static void Click(Control root, string key)
        {
            // A toolbar's button by its name or tooltip, a link of a LinkLabel by its text, or a control by its name or text.
            var button = All(root).OfType<ToolBar>().SelectMany(t => t.Buttons.Cast<ToolBarButton>())
                .FirstOrDefault(b => string.Equals(b.Name, key, StringComparison.OrdinalIgnoreCase) || string.Equals(Plain(b.ToolTipText), Plain(key), StringComparison.OrdinalIgnoreCase));
            if (button != null)
            {
                typeof(ToolBar).GetMethod("OnButtonClick", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(button.Parent, new object[] { new ToolBarButtonClickEventArgs(button) });
                return;
            }
            var link = All(root).OfType<LinkLabel>().SelectMany(l => Links(l).Select(k => new { l, k = k.Key, text = k.Value }))
                .FirstOrDefault(x => string.Equals(Plain(x.text), Plain(key), StringComparison.OrdinalIgnoreCase));
            var c = link?.l ?? FindControl(root, key);
            switch (c)
            {
                case Button b: b.PerformClick(); break;
                case LinkLabel l:
                    typeof(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.Instance | BindingFlags.NonPublic)
                        .Invoke(l, new object[] { new LinkLabelLinkClickedEventArgs(link?.k ?? (l.Links.Count > 0 ? l.Links[0] : null)) });
                    break;
                default:
                    // A user's click: a RadioButton or CheckBox checks itself, then Click is raised.
                    typeof(Control).GetMethod("OnClick", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(c, new object[] { EventArgs.Empty });
                    break;
            }
        }

        private static void SetValue(Control root, string key, string value)
        {
            var c = FindControl(root, key);
            switch (c)
            {
                case ComboBox co:
                    int i = co.FindStringExact(value);
                    if (i < 0) i = co.FindString(value);
                    if (i >= 0) co.SelectedIndex = i; else co.Text = value;
                    break;
                case CheckBox x: x.Checked = bool.Parse(value); break;
                case NumericUpDown n: n.Value = decimal.Parse(value, System.Globalization.CultureInfo.InvariantCulture); break;
                case ListBox lb: lb.SelectedIndex = lb.FindStringExact(value); break;
                case ListView lv:
                    foreach (ListViewItem it in lv.Items) it.Selected = it.Text == value;
                    break;
                case TreeView tv: tv.SelectedNode = Nodes(tv.Nodes).First(n => n.Text == value); break;
                default: c.Text = value; break;
            }
        }
    }
}
