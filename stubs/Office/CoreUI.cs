// Stand-in for the Office object model: Microsoft.Office.Core's command bars (CommandBars, CommandBar,
// controls with Click/Change events), the ribbon interfaces (IRibbonControl, IRibbonUI,
// IRibbonExtensibility) and custom task panes (ICustomTaskPaneConsumer, ICTPFactory, CustomTaskPane),
// plus Extensibility.IDTExtensibility2 and stdole.IPictureDisp, as this project's PowerPoint add-in
// (014) and the host example use them. Controls keep captions, tags, visibility and raise their events
// when Execute is called; nothing is drawn.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;

namespace Microsoft.Office.Core
{
    public enum MsoBarPosition { msoBarLeft = 0, msoBarTop = 1, msoBarRight = 2, msoBarBottom = 3, msoBarFloating = 4, msoBarPopup = 5, msoBarMenuBar = 6 }
    public enum MsoBarProtection { msoBarNoProtection = 0, msoBarNoCustomize = 1, msoBarNoResize = 2, msoBarNoMove = 4, msoBarNoChangeVisible = 8, msoBarNoChangeDock = 16, msoBarNoVerticalDock = 32, msoBarNoHorizontalDock = 64 }
    public enum MsoBarType { msoBarTypeNormal = 0, msoBarTypeMenuBar = 1, msoBarTypePopup = 2 }
    public enum MsoControlType
    {
        msoControlCustom = 0, msoControlButton = 1, msoControlEdit = 2, msoControlDropdown = 3, msoControlComboBox = 4,
        msoControlButtonDropdown = 5, msoControlSplitDropdown = 6, msoControlOCXDropdown = 7, msoControlGenericDropdown = 8,
        msoControlGraphicDropdown = 9, msoControlPopup = 10
    }
    public enum MsoButtonStyle
    {
        msoButtonAutomatic = 0, msoButtonIcon = 1, msoButtonCaption = 2, msoButtonIconAndCaption = 3,
        msoButtonIconAndWrapCaption = 7, msoButtonIconAndCaptionBelow = 11, msoButtonWrapCaption = 14, msoButtonIconAndWrapCaptionBelow = 15
    }
    public enum MsoButtonState { msoButtonUp = 0, msoButtonDown = -1, msoButtonMixed = 2 }
    public enum MsoComboStyle { msoComboNormal = 0, msoComboLabel = 1 }
    public enum MsoCTPDockPosition { msoCTPDockPositionLeft = 0, msoCTPDockPositionTop = 1, msoCTPDockPositionRight = 2, msoCTPDockPositionBottom = 3, msoCTPDockPositionFloating = 4 }
    public enum MsoCTPDockPositionRestrict { msoCTPDockPositionRestrictNone = 0, msoCTPDockPositionRestrictNoChange = 1, msoCTPDockPositionRestrictNoHorizontal = 2, msoCTPDockPositionRestrictNoVertical = 3 }

    // ---- command bars (toolbars and menus of the versions before the ribbon) ---------------------------

    public class CommandBars : IEnumerable
    {
        internal readonly List<CommandBar> List = new List<CommandBar>();
        public CommandBars()
        {
            // The built-in bars the add-in looks up by name.
            foreach (var n in new[] { "Menu Bar", "Standard", "Formatting", "Drawing", "Slide Show", "Frames", "Shapes", "Slide Sorter", "Thumbnails", "Text", "Picture", "Notes Pane", "Slide Show Browse", "Slide Show Popup", "Tools", "Insert", "View", "Spelling" })
                List.Add(new CommandBar(this, n, n == "Menu Bar" ? MsoBarPosition.msoBarMenuBar : MsoBarPosition.msoBarTop, false));
        }
        public int Count => List.Count;
        [IndexerName("Item")]
        public CommandBar this[object Index]
        {
            get
            {
                if (Index is string s)
                {
                    var b = List.FirstOrDefault(x => string.Equals(x.Name, s, StringComparison.OrdinalIgnoreCase));
                    if (b == null) throw new ArgumentException("Invalid procedure call or argument: no command bar '" + s + "'");
                    return b;
                }
                return List[Convert.ToInt32(Index) - 1];
            }
        }
        public CommandBar ActiveMenuBar => List[0];
        /// <summary>The control whose Click/Change is running.</summary>
        public CommandBarControl ActionControl { get; internal set; }
        public bool DisplayTooltips { get; set; } = true;
        public bool LargeButtons { get; set; }

        public CommandBar Add(object Name = null, object Position = null, object MenuBar = null, object Temporary = null)
        {
            string n = Name == null || Name is System.Reflection.Missing ? "Custom " + (List.Count + 1) : Convert.ToString(Name);
            if (List.Any(x => string.Equals(x.Name, n, StringComparison.OrdinalIgnoreCase)))
                throw new ArgumentException("Invalid procedure call or argument: a command bar named '" + n + "' exists");
            var pos = Position == null || Position is System.Reflection.Missing ? MsoBarPosition.msoBarTop : (MsoBarPosition)Convert.ToInt32(Position);
            var b = new CommandBar(this, n, pos, true);
            List.Add(b);
            return b;
        }

        public CommandBarControl FindControl(object Type = null, object Id = null, object Tag = null, object Visible = null, object Recursive = null)
            => AllControls().FirstOrDefault(c => Matches(c, Type, Id, Tag, Visible));
        public CommandBarControls FindControls(object Type = null, object Id = null, object Tag = null, object Visible = null)
        {
            var found = AllControls().Where(c => Matches(c, Type, Id, Tag, Visible)).ToList();
            return found.Count == 0 ? null : new CommandBarControls(null, found);
        }
        internal IEnumerable<CommandBarControl> AllControls() => List.SelectMany(b => b.Controls.Deep());
        internal static bool Matches(CommandBarControl c, object Type, object Id, object Tag, object Visible)
        {
            bool M(object o) => o != null && !(o is System.Reflection.Missing);
            if (M(Type) && (int)c.Type != Convert.ToInt32(Type)) return false;
            if (M(Id) && c.Id != Convert.ToInt32(Id)) return false;
            if (M(Tag) && c.Tag != Convert.ToString(Tag)) return false;
            if (M(Visible) && Convert.ToBoolean(Visible) && !c.Visible) return false;
            return true;
        }
        public void ReleaseFocus() { }
        public void ExecuteMso(string idMso) { }
        public IEnumerator GetEnumerator() => List.ToList().GetEnumerator();
    }

    public class CommandBar
    {
        internal readonly CommandBars Bars;
        internal CommandBar(CommandBars bars, string name, MsoBarPosition pos, bool custom)
        {
            Bars = bars; Name = name; NameLocal = name; Position = pos; BuiltIn = !custom;
            Controls = new CommandBarControls(this, null);
        }
        public string Name { get; set; }
        public string NameLocal { get; set; }
        public CommandBarControls Controls { get; }
        public bool Visible { get; set; }
        public bool Enabled { get; set; } = true;
        public bool BuiltIn { get; }
        public MsoBarPosition Position { get; set; }
        public MsoBarProtection Protection { get; set; }
        public MsoBarType Type => Position == MsoBarPosition.msoBarPopup ? MsoBarType.msoBarTypePopup : Position == MsoBarPosition.msoBarMenuBar ? MsoBarType.msoBarTypeMenuBar : MsoBarType.msoBarTypeNormal;
        public int Left { get; set; }
        public int Top { get; set; }
        public int Width { get; set; } = 200;
        public int Height { get; set; } = 26;
        public int RowIndex { get; set; }
        public int Index => Bars == null ? 0 : Bars.List.IndexOf(this) + 1;
        public object Parent => Bars;
        public void Delete() { Bars?.List.Remove(this); }
        public void Reset() { }
        public void ShowPopup(object x = null, object y = null) { }
        public CommandBarControl FindControl(object Type = null, object Id = null, object Tag = null, object Visible = null, object Recursive = null)
            => Controls.Deep().FirstOrDefault(c => CommandBars.Matches(c, Type, Id, Tag, Visible));
    }

    public class CommandBarControls : IEnumerable
    {
        private readonly CommandBar bar;
        internal readonly List<CommandBarControl> List;
        internal CommandBarControls(CommandBar b, List<CommandBarControl> list) { bar = b; List = list ?? new List<CommandBarControl>(); }
        public int Count => List.Count;
        [IndexerName("Item")]
        public CommandBarControl this[object Index]
        {
            get
            {
                if (Index is string s)
                {
                    var c = List.FirstOrDefault(x => string.Equals(x.Caption?.Replace("&", ""), s.Replace("&", ""), StringComparison.OrdinalIgnoreCase));
                    if (c == null) throw new ArgumentException("Invalid procedure call or argument: no control '" + s + "'");
                    return c;
                }
                return List[Convert.ToInt32(Index) - 1];
            }
        }
        public CommandBar Parent => bar;

        /// <summary>A new button, combo box or popup (menu) at Before or at the end.</summary>
        public CommandBarControl Add(object Type = null, object Id = null, object Parameter = null, object Before = null, object Temporary = null)
        {
            bool M(object o) => o != null && !(o is System.Reflection.Missing);
            var t = M(Type) ? (MsoControlType)Convert.ToInt32(Type) : MsoControlType.msoControlButton;
            CommandBarControl c;
            switch (t)
            {
                case MsoControlType.msoControlPopup: c = new CommandBarPopup(); break;
                case MsoControlType.msoControlComboBox: case MsoControlType.msoControlDropdown: case MsoControlType.msoControlEdit: c = new CommandBarComboBox(); break;
                default: c = new CommandBarButton(); break;
            }
            c.Type = t;
            c.Id = M(Id) ? Convert.ToInt32(Id) : 1;
            c.Parameter = M(Parameter) ? Convert.ToString(Parameter) : "";
            c.Owner = this;
            int at = M(Before) ? Math.Min(Convert.ToInt32(Before) - 1, List.Count) : List.Count;
            List.Insert(Math.Max(0, at), c);
            return c;
        }
        internal IEnumerable<CommandBarControl> Deep()
        {
            foreach (var c in List.ToList())
            {
                yield return c;
                if (c is CommandBarPopup p) foreach (var d in p.Controls.Deep()) yield return d;
            }
        }
        public IEnumerator GetEnumerator() => List.ToList().GetEnumerator();
    }

    public class CommandBarControl
    {
        internal CommandBarControls Owner;
        public string Caption { get; set; } = "";
        public string Tag { get; set; } = "";
        public string ToolTipText { get; set; } = "";
        public string DescriptionText { get; set; } = "";
        public string OnAction { get; set; } = "";
        public string Parameter { get; set; } = "";
        public string HelpFile { get; set; } = "";
        public int HelpContextId { get; set; }
        public bool Visible { get; set; } = true;
        public bool Enabled { get; set; } = true;
        public bool BeginGroup { get; set; }
        public bool BuiltIn => false;
        public bool IsPriorityDropped => false;
        public int Id { get; internal set; } = 1;
        public MsoControlType Type { get; internal set; }
        public int Index => Owner == null ? 0 : Owner.List.IndexOf(this) + 1;
        public int Priority { get; set; }
        public int Width { get; set; } = 23;
        public int Height { get; set; } = 22;
        public int Left => 0;
        public int Top => 0;
        public object Parent => Owner?.Parent;
        public object Control => this;
        public virtual void Execute() { }
        public void Delete(object Temporary = null) { Owner?.List.Remove(this); }
        public void SetFocus() { }
        public void Reset() { }
        public CommandBarControl Copy(object Bar = null, object Before = null) => this;
        public CommandBarControl Move(object Bar = null, object Before = null) => this;
    }

    public delegate void _CommandBarButtonEvents_ClickEventHandler(CommandBarButton Ctrl, ref bool CancelDefault);
    public delegate void _CommandBarComboBoxEvents_ChangeEventHandler(CommandBarComboBox Ctrl);

    /// <summary>The button's interop interface (code casts a button to it to reach Visible).</summary>
    public interface _CommandBarButton { bool Visible { get; set; } }

    public class CommandBarButton : CommandBarControl, _CommandBarButton
    {
        public event _CommandBarButtonEvents_ClickEventHandler Click;
        public MsoButtonStyle Style { get; set; } = MsoButtonStyle.msoButtonAutomatic;
        public MsoButtonState State { get; set; } = MsoButtonState.msoButtonUp;
        public int FaceId { get; set; }
        public string ShortcutText { get; set; } = "";
        public stdole.IPictureDisp Picture { get; set; }
        public stdole.IPictureDisp Mask { get; set; }
        public bool BuiltInFace { get; set; }
        public void CopyFace() { }
        public void PasteFace() { }
        /// <summary>Presses the button: raises Click.</summary>
        public override void Execute()
        {
            bool cancel = false;
            var bars = FindBars();
            if (bars != null) bars.ActionControl = this;
            try { Click?.Invoke(this, ref cancel); }
            finally { if (bars != null) bars.ActionControl = null; }
        }
        private CommandBars FindBars() => (Owner?.Parent)?.Bars;
    }

    public class CommandBarComboBox : CommandBarControl
    {
        private readonly List<string> items = new List<string>();
        private string text = "";
        public event _CommandBarComboBoxEvents_ChangeEventHandler Change;
        public MsoComboStyle Style { get; set; }
        public int DropDownLines { get; set; }
        public int DropDownWidth { get; set; }
        public int ListCount => items.Count;
        public int ListHeaderCount { get; set; } = -1;
        public int ListIndex
        {
            get => items.IndexOf(text) + 1;
            set => text = value >= 1 && value <= items.Count ? items[value - 1] : "";
        }
        public string Text { get => text; set => text = value ?? ""; }
        public string List(int Index) => items[Index - 1];
        public void set_List(int Index, string value) => items[Index - 1] = value;
        public void AddItem(string Text, object Index = null)
        {
            if (Index == null || Index is System.Reflection.Missing) items.Add(Text);
            else items.Insert(Math.Min(Convert.ToInt32(Index) - 1, items.Count), Text);
        }
        public void RemoveItem(int Index) => items.RemoveAt(Index - 1);
        public void Clear() { items.Clear(); text = ""; }
        /// <summary>Chooses an entry (by its text) and raises Change, as picking it in the box does.</summary>
        public override void Execute() { Change?.Invoke(this); }
        public void Choose(string value) { Text = value; Change?.Invoke(this); }
    }

    public class CommandBarPopup : CommandBarControl
    {
        public CommandBarPopup() { CommandBar = new CommandBar(null, "", MsoBarPosition.msoBarPopup, true); }
        public CommandBar CommandBar { get; }
        public CommandBarControls Controls => CommandBar.Controls;
    }

    // ---- ribbon -----------------------------------------------------------------------------------------

    public interface IRibbonControl
    {
        string Id { get; }
        object Context { get; }
        string Tag { get; }
    }

    /// <summary>A ribbon control as the host hands it to a callback.</summary>
    public class RibbonControl : IRibbonControl
    {
        public RibbonControl(string id, string tag = "", object context = null) { Id = id; Tag = tag ?? ""; Context = context; }
        public string Id { get; }
        public object Context { get; }
        public string Tag { get; }
    }

    public interface IRibbonUI
    {
        void Invalidate();
        void InvalidateControl(string ControlID);
        void InvalidateControlMso(string ControlID);
        void ActivateTab(string ControlID);
        void ActivateTabMso(string ControlID);
        void ActivateTabQ(string ControlID, string Namespace);
    }

    /// <summary>The ribbon the host gives to onLoad: it records which controls were invalidated.</summary>
    public class RibbonUI : IRibbonUI
    {
        public event Action<string> Invalidated;
        public readonly List<string> InvalidatedControls = new List<string>();
        public string ActiveTab { get; private set; }
        public void Invalidate() { InvalidatedControls.Add("*"); Invalidated?.Invoke(null); }
        public void InvalidateControl(string ControlID) { InvalidatedControls.Add(ControlID); Invalidated?.Invoke(ControlID); }
        public void InvalidateControlMso(string ControlID) { InvalidateControl(ControlID); }
        public void ActivateTab(string ControlID) { ActiveTab = ControlID; }
        public void ActivateTabMso(string ControlID) { ActiveTab = ControlID; }
        public void ActivateTabQ(string ControlID, string Namespace) { ActiveTab = ControlID; }
    }

    public interface IRibbonExtensibility
    {
        string GetCustomUI(string RibbonID);
    }

    // ---- custom task panes --------------------------------------------------------------------------------

    public interface ICustomTaskPaneConsumer
    {
        void CTPFactoryAvailable(ICTPFactory CTPFactoryInst);
    }

    public interface ICTPFactory
    {
        CustomTaskPane CreateCTP(string CTPAxID, string CTPTitle, object CTPParentWindow = null);
    }

    public delegate void _CustomTaskPaneEvents_VisibleStateChangeEventHandler(CustomTaskPane CustomTaskPaneInst);
    public delegate void _CustomTaskPaneEvents_DockPositionStateChangeEventHandler(CustomTaskPane CustomTaskPaneInst);

    /// <summary>A task pane holding the add-in's UserControl; the host shows ContentControl when Visible.</summary>
    public class CustomTaskPane
    {
        private bool visible;
        private MsoCTPDockPosition dock = MsoCTPDockPosition.msoCTPDockPositionRight;
        internal CustomTaskPane(string title, object content, object window, CTPFactory f) { Title = title; ContentControl = content; Window = window; Factory = f; }
        internal readonly CTPFactory Factory;
        public event _CustomTaskPaneEvents_VisibleStateChangeEventHandler VisibleStateChange;
        public event _CustomTaskPaneEvents_DockPositionStateChangeEventHandler DockPositionStateChange;
        public string Title { get; }
        public object ContentControl { get; }
        public object Window { get; }
        public object Application => Factory?.Application;
        public int Width { get; set; } = 200;
        public int Height { get; set; } = 400;
        public bool Deleted { get; private set; }
        public MsoCTPDockPositionRestrict DockPositionRestrict { get; set; }
        public MsoCTPDockPosition DockPosition { get => dock; set { dock = value; DockPositionStateChange?.Invoke(this); } }
        public bool Visible
        {
            get => visible;
            set { if (visible == value) return; visible = value; VisibleStateChange?.Invoke(this); Factory?.OnChanged(this); }
        }
        public void Delete() { visible = false; Deleted = true; Factory?.Panes.Remove(this); Factory?.OnChanged(this); }
    }

    /// <summary>The host's task-pane factory: CreateCTP makes the UserControl named by CTPAxID
    /// (its ProgId attribute or full type name, searched in the loaded assemblies).</summary>
    public class CTPFactory : ICTPFactory
    {
        public readonly List<CustomTaskPane> Panes = new List<CustomTaskPane>();
        public object Application { get; set; }
        public event Action<CustomTaskPane> PaneChanged;
        internal void OnChanged(CustomTaskPane p) => PaneChanged?.Invoke(p);

        public CustomTaskPane CreateCTP(string CTPAxID, string CTPTitle, object CTPParentWindow = null)
        {
            Type t = null;
            foreach (var asm in AppDomain.CurrentDomain.GetAssemblies())
            {
                Type[] types;
                try { types = asm.GetTypes(); }
                catch (System.Reflection.ReflectionTypeLoadException e) { types = e.Types.Where(x => x != null).ToArray(); }
                catch (Exception) { continue; }
                t = types.FirstOrDefault(x => x.FullName == CTPAxID)
                    ?? types.FirstOrDefault(x => x.GetCustomAttributes(typeof(System.Runtime.InteropServices.ProgIdAttribute), false)
                        .Cast<System.Runtime.InteropServices.ProgIdAttribute>().Any(a => a.Value == CTPAxID));
                if (t != null) break;
            }
            if (t == null) throw new System.Runtime.InteropServices.COMException("Class not registered: " + CTPAxID);
            var pane = new CustomTaskPane(CTPTitle, Activator.CreateInstance(t), CTPParentWindow is System.Reflection.Missing ? null : CTPParentWindow, this);
            Panes.Add(pane);
            OnChanged(pane);
            return pane;
        }
    }
}

namespace Extensibility
{
    public enum ext_ConnectMode { ext_cm_AfterStartup = 0, ext_cm_Startup = 1, ext_cm_External = 2, ext_cm_CommandLine = 3, ext_cm_Solution = 4, ext_cm_UISetup = 5 }
    public enum ext_DisconnectMode { ext_dm_HostShutdown = 0, ext_dm_UserClosed = 1, ext_dm_UISetupComplete = 2, ext_dm_SolutionClosed = 3 }

    /// <summary>The add-in interface the host calls (OnConnection ... OnBeginShutdown).</summary>
    public interface IDTExtensibility2
    {
        void OnConnection(object Application, ext_ConnectMode ConnectMode, object AddInInst, ref Array custom);
        void OnDisconnection(ext_DisconnectMode RemoveMode, ref Array custom);
        void OnAddInsUpdate(ref Array custom);
        void OnStartupComplete(ref Array custom);
        void OnBeginShutdown(ref Array custom);
    }
}

namespace stdole
{
    /// <summary>A picture handed to Office (ribbon/toolbar images).</summary>
    public interface IPictureDisp
    {
        int Handle { get; }
        int hPal { get; }
        short Type { get; }
        int Width { get; }
        int Height { get; }
    }

    /// <summary>An IPictureDisp over a .NET image.</summary>
    public class StdPicture : IPictureDisp
    {
        public StdPicture(System.Drawing.Image image) { Image = image; }
        public System.Drawing.Image Image { get; }
        public int Handle => 0;
        public int hPal => 0;
        public short Type => 1;
        public int Width => Image == null ? 0 : Image.Width * 2540 / 96;
        public int Height => Image == null ? 0 : Image.Height * 2540 / 96;
    }
}
