// Stand-in for the ComponentOne C1Command library (namespace C1.Win.C1Command): command holder,
// commands, command links and their collections. Menus, toolbars and context menus hand on to
// WinForms MenuStrip / ToolStrip / ContextMenuStrip (see Bars.cs). Only the members the programs call.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1Command
{
    [Flags]
    public enum ButtonLookFlags { Default = 0, Text = 1, Image = 2, TextAndImage = 3 }

    public enum ButtonLayoutEnum { TextAfterImage = 0, TextBeforeImage = 1, TextBelow = 2 }

    public enum LargeMenuDisplayEnum { Automatic = 0 }

    public class ClickEventArgs : EventArgs
    {
        public ClickEventArgs(C1CommandLinkBase callerLink) { CallerLink = callerLink; }
        public C1CommandLinkBase CallerLink { get; }
    }

    public delegate void ClickEventHandler(object sender, ClickEventArgs e);

    /// <summary>Something that shows a list of command links (a menu, toolbar or context menu).</summary>
    internal interface ILinkHost
    {
        void LinksChanged();
    }

    /// <summary>Holds the commands of a form; runs their shortcut keys while the focus is inside Owner.</summary>
    public class C1CommandHolder : Component, ISupportInitialize
    {
        private static readonly List<C1CommandHolder> owned = new List<C1CommandHolder>();
        private static bool filterAdded;
        private Control owner;
        private ImageList imageList;

        public C1CommandHolder() { Commands = new CommandCollection(this); }
        public C1CommandHolder(IContainer container) : this() { container?.Add(this); }

        public CommandCollection Commands { get; }

        public Control Owner
        {
            get { return owner; }
            set
            {
                owner = value;
                lock (owned) { if (!owned.Contains(this)) owned.Add(this); }
                if (value != null) value.Disposed += (s, e) => { lock (owned) owned.Remove(this); };
                if (!filterAdded) { filterAdded = true; Application.AddMessageFilter(new ShortcutFilter()); }
            }
        }

        public ImageList ImageList
        {
            get { return imageList; }
            set { imageList = value; foreach (C1Command c in Commands) c.OnChanged(); }
        }

        public void BeginInit() { LinkHosts.Suspend(); }
        public void EndInit() { LinkHosts.Resume(); }

        protected override void Dispose(bool disposing)
        {
            lock (owned) owned.Remove(this);
            base.Dispose(disposing);
        }

        /// <summary>Runs the enabled command whose shortcut is <paramref name="keys"/>, looking from the focused control outwards.</summary>
        internal static bool RunShortcut(Control focused, Keys keys)
        {
            for (Control c = focused; c != null; c = c.Parent)
            {
                C1CommandHolder[] hs;
                lock (owned) hs = owned.ToArray();
                foreach (C1CommandHolder h in hs)
                {
                    if (h.owner != c || c.IsDisposed) continue;
                    foreach (C1Command cmd in h.Commands)
                    {
                        if (cmd.Shortcut == Shortcut.None || (Keys)cmd.Shortcut != keys || !cmd.Enabled || !cmd.Visible) continue;
                        cmd.Invoke(cmd.Links.Count > 0 ? cmd.Links[0] : null);
                        return true;
                    }
                }
            }
            return false;
        }

        private class ShortcutFilter : IMessageFilter
        {
            public bool PreFilterMessage(ref Message m)
            {
                if (m.Msg != 0x100 && m.Msg != 0x104) return false; // WM_KEYDOWN, WM_SYSKEYDOWN
                Keys key = (Keys)(int)(long)m.WParam & Keys.KeyCode;
                if (key == Keys.ControlKey || key == Keys.ShiftKey || key == Keys.Menu) return false;
                Control c = Control.FromChildHandle(m.HWnd);
                return c != null && RunShortcut(c, key | Control.ModifierKeys);
            }
        }
    }

    public class CommandCollection : Collection<C1Command>
    {
        private readonly C1CommandHolder holder;
        internal CommandCollection(C1CommandHolder holder) { this.holder = holder; }

        public void AddRange(C1Command[] commands) { foreach (C1Command c in commands) Add(c); }

        protected override void InsertItem(int index, C1Command item)
        {
            base.InsertItem(index, item);
            item.Holder = holder;
            item.OnChanged();
        }
    }

    /// <summary>A command: text, image, shortcut and state shared by every link that shows it.</summary>
    public class C1Command : Component
    {
        private string text = "", toolTipText, name;
        private Image image, iconImage;
        private Icon icon;
        private int imageIndex = -1;
        private Shortcut shortcut = Shortcut.None;
        private bool showShortcut = true, enabled = true, visible = true, isChecked, showTextAsToolTip = true;

        internal readonly List<C1CommandLinkBase> Links = new List<C1CommandLinkBase>();
        internal C1CommandHolder Holder;

        public event ClickEventHandler Click;

        public string Name { get { return name ?? Site?.Name; } set { name = value; } }
        public string Category { get; set; }
        public object UserData { get; set; }
        public bool CheckAutoToggle { get; set; }

        public string Text { get { return text; } set { Set(ref text, value ?? "", true); } }
        public string ToolTipText { get { return toolTipText; } set { Set(ref toolTipText, value, false); } }
        public Image Image { get { return image; } set { Set(ref image, value, false); } }
        public Icon Icon
        {
            get { return icon; }
            set { icon = value; iconImage = value?.ToBitmap(); OnChanged(); }
        }
        public int ImageIndex { get { return imageIndex; } set { Set(ref imageIndex, value, false); } }
        public Shortcut Shortcut { get { return shortcut; } set { Set(ref shortcut, value, false); } }
        public bool ShowShortcut { get { return showShortcut; } set { Set(ref showShortcut, value, false); } }
        public bool Enabled { get { return enabled; } set { Set(ref enabled, value, false); } }
        public bool Visible { get { return visible; } set { Set(ref visible, value, false); } }
        public bool Checked { get { return isChecked; } set { Set(ref isChecked, value, false); } }
        public bool ShowTextAsToolTip { get { return showTextAsToolTip; } set { Set(ref showTextAsToolTip, value, false); } }

        private void Set<T>(ref T field, T value, bool mayChangeKind)
        {
            if (EqualityComparer<T>.Default.Equals(field, value)) return;
            bool wasSeparator = IsSeparator;
            field = value;
            if (mayChangeKind && wasSeparator != IsSeparator)
                foreach (C1CommandLinkBase l in Links.ToArray()) l.Parent?.Host.LinksChanged();
            else OnChanged();
        }

        /// <summary>A command whose text is "-" shows as a separator line.</summary>
        internal bool IsSeparator => text == "-";

        internal Image DisplayImage
        {
            get
            {
                if (image != null) return image;
                if (iconImage != null) return iconImage;
                ImageList il = Holder?.ImageList;
                return il != null && imageIndex >= 0 && imageIndex < il.Images.Count ? il.Images[imageIndex] : null;
            }
        }

        internal void OnChanged()
        {
            foreach (C1CommandLinkBase l in Links.ToArray()) l.UpdateItems();
        }

        /// <summary>Runs the command as if <paramref name="link"/> had been clicked.</summary>
        internal void Invoke(C1CommandLinkBase link)
        {
            if (!enabled) return;
            if (CheckAutoToggle) Checked = !Checked;
            OnClick(new ClickEventArgs(link));
        }

        protected virtual void OnClick(ClickEventArgs e) { Click?.Invoke(this, e); }
    }

    /// <summary>A command that hosts a control; shown here like a plain command.</summary>
    public class C1CommandControl : C1Command
    {
        /// <summary>
        /// Control is only stored in this stub, and the command shows as a plain item; in
        /// C1Command, C1CommandControl hosts that control inside the toolbar or menu.
        /// </summary>
        public Control Control { get; set; }
    }

    /// <summary>Shows a command in one menu or toolbar.</summary>
    public class C1CommandLinkBase : Component
    {
        private C1Command command;
        private string text, toolTipText;
        private ButtonLookFlags buttonLook;
        private bool delimiter;
        internal readonly List<ToolStripItem> Items = new List<ToolStripItem>();
        internal C1CommandLinks Parent;

        public C1Command Command
        {
            get { return command; }
            set
            {
                if (command == value) return;
                command?.Links.Remove(this);
                command = value;
                command?.Links.Add(this);
                Parent?.Host.LinksChanged();
            }
        }

        /// <summary>The link's own text, or the command's text when the link has none.</summary>
        public string Text
        {
            get { return text ?? command?.Text ?? ""; }
            set { text = value; UpdateItems(); }
        }

        public string ToolTipText { get { return toolTipText; } set { toolTipText = value; UpdateItems(); } }
        public ButtonLookFlags ButtonLook { get { return buttonLook; } set { buttonLook = value; UpdateItems(); } }
        public bool Delimiter { get { return delimiter; } set { delimiter = value; Parent?.Host.LinksChanged(); } }
        /// <summary>
        /// NewColumn is only stored in this stub, so menus stay in one column; in C1Command it
        /// starts a new menu column at this link.
        /// </summary>
        public bool NewColumn { get; set; }
        public int Index => Parent == null ? -1 : Parent.IndexOf(this);

        internal void UpdateItems()
        {
            foreach (ToolStripItem it in Items) Bars.Apply(this, it);
        }
    }

    public class C1CommandLink : C1CommandLinkBase
    {
    }

    /// <summary>The links shown by one menu, context menu or toolbar.</summary>
    public class C1CommandLinks : Collection<C1CommandLinkBase>
    {
        internal readonly ILinkHost Host;
        internal C1CommandLinks(ILinkHost host) { Host = host; }

        public void AddRange(C1CommandLinkBase[] links)
        {
            foreach (C1CommandLinkBase l in links) { l.Parent = this; Items.Add(l); }
            Host.LinksChanged();
        }

        protected override void InsertItem(int index, C1CommandLinkBase item)
        {
            item.Parent = this;
            base.InsertItem(index, item);
            Host.LinksChanged();
        }

        protected override void SetItem(int index, C1CommandLinkBase item)
        {
            item.Parent = this;
            base.SetItem(index, item);
            Host.LinksChanged();
        }

        protected override void RemoveItem(int index)
        {
            this[index].Parent = null;
            base.RemoveItem(index);
            Host.LinksChanged();
        }

        protected override void ClearItems()
        {
            foreach (C1CommandLinkBase l in this) l.Parent = null;
            base.ClearItems();
            Host.LinksChanged();
        }
    }

    /// <summary>A command that opens a submenu of links.</summary>
    public class C1CommandMenu : C1Command, ILinkHost
    {
        public C1CommandMenu() { CommandLinks = new C1CommandLinks(this); }

        public C1CommandLinks CommandLinks { get; }
        public Font Font { get; set; }
        /// <summary>
        /// LargeMenuDisplay is only stored in this stub and has no effect on how the menu is shown.
        /// </summary>
        public LargeMenuDisplayEnum LargeMenuDisplay { get; set; }

        /// <summary>The menus and toolbars that show this menu rebuild their items.</summary>
        void ILinkHost.LinksChanged()
        {
            foreach (C1CommandLinkBase l in Links.ToArray()) l.Parent?.Host.LinksChanged();
        }
    }

    /// <summary>A popup menu of links, shown by <see cref="ShowContextMenu"/>.</summary>
    public class C1ContextMenu : C1CommandMenu
    {
        public Color BackColor { get; set; } = Color.Empty;
        public int Width { get; set; }

        public void ShowContextMenu(Control control, Point pos)
        {
            var strip = new ContextMenuStrip();
            if (Font != null) strip.Font = Font;
            if (!BackColor.IsEmpty) strip.BackColor = BackColor;
            if (Width > 0) strip.MinimumSize = new Size(Width, 0);
            strip.Items.AddRange(Bars.BuildItems(CommandLinks, false));
            strip.Closed += (s, e) => control.BeginInvoke((MethodInvoker)delegate { Bars.Detach(strip.Items); strip.Dispose(); });
            strip.Show(control, pos);
        }
    }
}
