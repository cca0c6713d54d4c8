// Stand-in for PowerPoint's window (the host of the add-in 014): the ribbon's controls by label as
// menus, the slides of the active presentation, the task panes the add-in creates beside them, and a
// command line. Commands come typed on stdin or from a script file (PowerPointHost.exe [script]);
// at the end of the input the host quits (the add-in gets OnBeginShutdown/OnDisconnection).
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Office.Core;

namespace PowerPointHost
{
    public static class Program
    {
        [STAThread]
        public static int Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException);
            Application.ThreadException += (s, e) => Console.WriteLine("error: " + e.Exception);
            var host = new AddinHost();
            var form = new HostForm(host);
            host.HostWindow = form;
            TextReader input = args.Length > 0 && args[0] != "-" ? File.OpenText(args[0]) : Console.In;
            form.Shown += (s, e) => new Thread(() => ReadCommands(input, form)) { IsBackground = true }.Start();
            Application.Run(form);
            return 0;
        }

        private static int OpenDialogs()
        {
            for (int i = 0; i < 5; i++)
            {
                try { return Application.OpenForms.Cast<Form>().Count(f => f.Modal && f.Visible); }
                catch (InvalidOperationException) { Thread.Sleep(10); }
            }
            return 0;
        }

        /// <summary>
        /// Each command runs on the window's thread. A command that opens a dialog keeps running
        /// while the dialog is open: the next commands (click dialog OK ...) go to the dialog.
        /// </summary>
        private static void ReadCommands(TextReader input, HostForm form)
        {
            var pending = new List<IAsyncResult>();
            // The start goes first, like a command: a window the add-in opens at start can be answered.
            string line = "start";
            do
            {
                string cmd = line;
                if (cmd.Trim() == "" || cmd.TrimStart().StartsWith("#")) continue;
                Console.WriteLine("> " + cmd);
                if (cmd.Trim() == "running")
                {
                    // Commands still running (each waits for a dialog it opened).
                    pending.RemoveAll(r => r.IsCompleted);
                    Console.WriteLine("  " + pending.Count + " command(s) still running");
                    continue;
                }
                int dialogs = OpenDialogs();
                var sw = Stopwatch.StartNew();
                pending.Add(form.BeginInvoke(new Action(() => { if (cmd == "start") form.StartAddin(); else form.Run(cmd); })));
                var current = pending[pending.Count - 1];
                while (!current.IsCompleted)
                {
                    if (OpenDialogs() > dialogs && sw.ElapsedMilliseconds > 300) break;
                    if (sw.ElapsedMilliseconds > 300000) { Console.WriteLine("(still running)"); break; }
                    Thread.Sleep(50);
                }
                pending.RemoveAll(r => r.IsCompleted);
            }
            while ((line = input.ReadLine()) != null);
            form.BeginInvoke(new Action(() => form.Run("quit")));
        }
    }

    /// <summary>PowerPoint's window as far as the add-in needs it.</summary>
    public class HostForm : Form
    {
        private readonly AddinHost host;
        private readonly MenuStrip ribbon = new MenuStrip { Dock = DockStyle.Top };
        private readonly ListBox slides = new ListBox { Dock = DockStyle.Fill, IntegralHeight = false };
        private readonly TabControl panes = new TabControl { Dock = DockStyle.Right, Width = 260 };
        private readonly TextBox command = new TextBox { Dock = DockStyle.Bottom };
        private bool filling;
        public bool Quitting { get; private set; }

        public HostForm(AddinHost host)
        {
            this.host = host;
            Text = "PowerPoint (host of the add-in)";
            Size = new Size(1000, 700);
            Controls.Add(slides);
            Controls.Add(panes);
            Controls.Add(command);
            Controls.Add(ribbon);
            MainMenuStrip = ribbon;
            command.KeyDown += (s, e) =>
            {
                if (e.KeyCode != Keys.Enter) return;
                string c = command.Text; command.Text = "";
                Console.WriteLine("> " + c);
                Run(c);
            };
            slides.SelectedIndexChanged += (s, e) =>
            {
                if (!filling && slides.SelectedIndex >= 0) Run("select slide " + (slides.SelectedIndex + 1));
            };
            FormClosing += (s, e) => { if (!Quitting) { Quitting = true; try { host.Quit(); } catch (Exception ex) { Console.WriteLine("error: " + ex.Message); } } };
        }

        public void StartAddin()
        {
            try { host.Start(); }
            catch (Exception ex) { Console.WriteLine("error: the add-in did not start: " + ex); }
            BuildRibbon();
            RefreshViews();
            Console.WriteLine("PowerPoint host ready (PowerPoint " + host.App.Version + "); type help for the commands");
        }

        /// <summary>Carries out a command and shows the result (errors are printed, as the add-in's own would).</summary>
        public void Run(string cmd)
        {
            try
            {
                if (cmd.Trim().ToLowerInvariant() == "quit")
                {
                    // PowerPoint ends: the add-in is told (it may ask to save the session: the next
                    // commands answer it). A second quit, or the end of the input, ends at once.
                    if (!Quitting)
                    {
                        Quitting = true;
                        host.Execute(cmd);
                    }
                    Console.Out.Flush();
                    Environment.Exit(0);
                }
                host.Execute(cmd);
            }
            catch (Exception ex)
            {
                Console.WriteLine("error: " + (ex is System.Reflection.TargetInvocationException && ex.InnerException != null ? ex.InnerException : ex));
            }
            if (!Quitting) RefreshViews();
            Console.Out.Flush();
        }

        /// <summary>The ribbon: one menu per top-level control of the add-in's tab, by label.</summary>
        public void BuildRibbon()
        {
            ribbon.Items.Clear();
            if (host.RibbonRoot == null) return;
            foreach (var tab in host.AllControls().Where(n => n.Kind == "tab"))
                foreach (var group in tab.Children)
                    foreach (var c in group.Children) ribbon.Items.Add(Item(c));
        }

        private ToolStripItem Item(RibbonNode n)
        {
            if (n.Kind == "menuSeparator") return new ToolStripSeparator();
            string label;
            try { label = host.LabelOf(n); } catch { label = n.Id; }
            var item = new ToolStripMenuItem(label) { Name = n.Id, ToolTipText = n.Id };
            try { item.Visible = host.VisibleOf(n); } catch { }
            if (n.Kind == "dropDown")
            {
                try
                {
                    var items = host.DropDownItems(n, out int selected);
                    for (int i = 0; i < items.Count; i++)
                    {
                        int k = i;
                        item.DropDownItems.Add(new ToolStripMenuItem(items[i], null, (s, e) => Run("press " + n.Id + " " + k)) { Checked = i == selected });
                    }
                }
                catch (Exception ex) { Console.WriteLine("error: " + n.Id + ": " + ex.Message); }
            }
            else if (n.Children.Count > 0)
                foreach (var c in n.Children) item.DropDownItems.Add(Item(c));
            else if (n.Attr("onAction") != null)
                item.Click += (s, e) => Run("press " + n.Id);
            return item;
        }

        /// <summary>The slides list and the visible task panes.</summary>
        public void RefreshViews()
        {
            filling = true;
            slides.Items.Clear();
            var p = host.Active;
            if (p != null)
                for (int i = 1; i <= p.Slides.Count; i++)
                {
                    var s = p.Slides[i];
                    string title = "";
                    foreach (Microsoft.Office.Interop.PowerPoint.Shape sh in s.Shapes) { title = AddinHost.TextOf(sh); if (title != "") break; }
                    slides.Items.Add(i + "  " + s.Tags["SlideType"] + "  " + title.Replace("\r", " "));
                }
            filling = false;
            if (host.TaskPanes == null) return;
            var shown = host.TaskPanes.Panes.Where(t => t.Visible && t.ContentControl is Control).ToList();
            foreach (TabPage page in panes.TabPages.Cast<TabPage>().ToList())
                if (!shown.Any(t => t.ContentControl == page.Tag)) { page.Controls.Clear(); panes.TabPages.Remove(page); }
            foreach (var t in shown)
                if (!panes.TabPages.Cast<TabPage>().Any(pg => pg.Tag == t.ContentControl))
                {
                    var page = new TabPage(t.Title) { Tag = t.ContentControl };
                    var c = (Control)t.ContentControl;
                    c.Dock = DockStyle.Fill;
                    page.Controls.Add(c);
                    panes.TabPages.Add(page);
                }
        }
    }
}
