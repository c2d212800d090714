// Stand-in for the ComponentOne C1Command library (namespace C1.Win.C1Command): the main menu,
// toolbars and command dock, built on WinForms MenuStrip, ToolStrip and Panel, and the helper
// that turns command links into ToolStrip items and keeps them in step with their commands.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1Command
{
    /// <summary>Defers rebuilding menus and toolbars while a form's holder is being initialized.</summary>
    internal static class LinkHosts
    {
        private static int depth;
        private static readonly List<IRebuild> pending = new List<IRebuild>();

        public static void Suspend() { depth++; }

        public static void Resume()
        {
            if (depth > 0) depth--;
            if (depth > 0) return;
            IRebuild[] todo = pending.ToArray();
            pending.Clear();
            foreach (IRebuild r in todo) r.Rebuild();
        }

        public static void Request(IRebuild host)
        {
            if (depth == 0) host.Rebuild();
            else if (!pending.Contains(host)) pending.Add(host);
        }
    }

    internal interface IRebuild
    {
        void Rebuild();
    }

    internal static class Bars
    {
        /// <summary>Makes the items for a list of links; <paramref name="toolbar"/> picks buttons over menu items.</summary>
        public static ToolStripItem[] BuildItems(C1CommandLinks links, bool toolbar)
        {
            var list = new List<ToolStripItem>();
            foreach (C1CommandLinkBase link in links)
            {
                C1Command cmd = link.Command;
                if (cmd == null) continue;
                if (link.Delimiter && list.Count > 0) list.Add(new ToolStripSeparator());
                ToolStripItem item;
                if (cmd.IsSeparator) item = new ToolStripSeparator();
                else if (cmd is C1CommandMenu menu)
                {
                    ToolStripDropDownItem dd = toolbar ? (ToolStripDropDownItem)new ToolStripDropDownButton() : new ToolStripMenuItem();
                    dd.DropDownItems.AddRange(BuildItems(menu.CommandLinks, false));
                    if (menu.Font != null) dd.DropDown.Font = menu.Font;
                    item = dd;
                }
                else item = toolbar ? (ToolStripItem)new ToolStripButton() : new ToolStripMenuItem();
                item.Tag = link;
                if (!(item is ToolStripSeparator))
                {
                    C1CommandLinkBase l = link;
                    item.Click += (s, e) => l.Command?.Invoke(l);
                }
                link.Items.Add(item);
                Apply(link, item);
                list.Add(item);
            }
            return list.ToArray();
        }

        /// <summary>Forgets the items (and their submenus) so their links no longer update them.</summary>
        public static void Detach(ToolStripItemCollection items)
        {
            foreach (ToolStripItem it in items)
            {
                (it.Tag as C1CommandLinkBase)?.Items.Remove(it);
                if (it is ToolStripDropDownItem dd) Detach(dd.DropDownItems);
            }
        }

        /// <summary>Copies the command's state (text, image, shortcut, enabled, visible, checked) onto an item.</summary>
        public static void Apply(C1CommandLinkBase link, ToolStripItem item)
        {
            C1Command cmd = link.Command;
            if (cmd == null) return;
            item.Available = cmd.Visible;
            if (item is ToolStripSeparator) return;
            string text = link.Text;
            item.Text = text;
            item.Enabled = cmd.Enabled;
            Image img = cmd.DisplayImage;
            item.Image = img;
            string tip = link.ToolTipText ?? cmd.ToolTipText;
            if (tip == null && cmd.ShowTextAsToolTip) tip = text.Replace("&", "");
            item.ToolTipText = tip;

            if (item is ToolStripMenuItem mi)
            {
                mi.Checked = cmd.Checked;
                mi.ShortcutKeyDisplayString = cmd.ShowShortcut && cmd.Shortcut != Shortcut.None
                    ? TypeDescriptor.GetConverter(typeof(Keys)).ConvertToString((Keys)cmd.Shortcut) : null;
                mi.ShowShortcutKeys = mi.ShortcutKeyDisplayString != null;
                return;
            }
            if (item is ToolStripButton b) b.Checked = cmd.Checked;
            var bar = item.Owner as C1ToolBar ?? (link.Parent?.Host as C1ToolBar);
            ButtonLookFlags look = link.ButtonLook != ButtonLookFlags.Default ? link.ButtonLook
                : bar != null && bar.ButtonLookHorz != ButtonLookFlags.Default ? bar.ButtonLookHorz
                : img != null ? ButtonLookFlags.Image : ButtonLookFlags.Text;
            if (img == null) look |= ButtonLookFlags.Text;
            item.DisplayStyle = look == ButtonLookFlags.TextAndImage ? ToolStripItemDisplayStyle.ImageAndText
                : look == ButtonLookFlags.Image ? ToolStripItemDisplayStyle.Image : ToolStripItemDisplayStyle.Text;
            if (bar != null)
            {
                item.TextImageRelation = bar.ButtonLayoutHorz == ButtonLayoutEnum.TextBelow ? TextImageRelation.ImageAboveText
                    : bar.ButtonLayoutHorz == ButtonLayoutEnum.TextBeforeImage ? TextImageRelation.TextBeforeImage : TextImageRelation.ImageBeforeText;
                if (bar.ButtonWidth > 0)
                {
                    item.AutoSize = false;
                    item.Size = new Size(bar.ButtonWidth, Math.Max(bar.MinButtonSize, item.GetPreferredSize(Size.Empty).Height));
                }
                else item.AutoSize = true;
            }
        }
    }

    /// <summary>The form's menu bar: a MenuStrip showing the holder's command links.</summary>
    public class C1MainMenu : MenuStrip, ILinkHost, IRebuild
    {
        public C1MainMenu() { CommandLinks = new C1CommandLinks(this); }

        public C1CommandLinks CommandLinks { get; }
        public C1CommandHolder CommandHolder { get; set; }

        void ILinkHost.LinksChanged() { LinkHosts.Request(this); }

        void IRebuild.Rebuild()
        {
            Bars.Detach(Items);
            Items.Clear();
            Items.AddRange(Bars.BuildItems(CommandLinks, false));
        }
    }

    /// <summary>A toolbar: a ToolStrip showing command links as buttons.</summary>
    public class C1ToolBar : ToolStrip, ILinkHost, IRebuild
    {
        private ButtonLookFlags buttonLookHorz;
        private ButtonLayoutEnum buttonLayoutHorz;
        private int buttonWidth, minButtonSize;

        public C1ToolBar()
        {
            CommandLinks = new C1CommandLinks(this);
            Dock = DockStyle.None;
            GripStyle = ToolStripGripStyle.Hidden;
        }

        public C1CommandLinks CommandLinks { get; }
        public C1CommandHolder CommandHolder { get; set; }
        /// <summary>
        /// Border and Movable are only stored in this stub; in C1Command, Movable decides whether
        /// the user can drag the toolbar.
        /// </summary>
        public C1Border Border { get; } = new C1Border();
        public bool Movable { get; set; } = true;

        public ButtonLookFlags ButtonLookHorz { get { return buttonLookHorz; } set { buttonLookHorz = value; UpdateLinks(); } }
        public ButtonLayoutEnum ButtonLayoutHorz { get { return buttonLayoutHorz; } set { buttonLayoutHorz = value; UpdateLinks(); } }
        public int ButtonWidth { get { return buttonWidth; } set { buttonWidth = value; UpdateLinks(); } }
        public int MinButtonSize { get { return minButtonSize; } set { minButtonSize = value; UpdateLinks(); } }

        public bool Horizontal
        {
            get { return LayoutStyle != ToolStripLayoutStyle.VerticalStackWithOverflow; }
            set { LayoutStyle = value ? ToolStripLayoutStyle.HorizontalStackWithOverflow : ToolStripLayoutStyle.VerticalStackWithOverflow; }
        }

        private void UpdateLinks()
        {
            foreach (C1CommandLinkBase l in CommandLinks) l.UpdateItems();
        }

        void ILinkHost.LinksChanged() { LinkHosts.Request(this); }

        void IRebuild.Rebuild()
        {
            Bars.Detach(Items);
            Items.Clear();
            Items.AddRange(Bars.BuildItems(CommandLinks, true));
            UpdateLinks();
        }
    }

    public class C1Border
    {
        public int Width { get; set; }
    }

    /// <summary>The strip along a form edge that holds toolbars; a Panel docked at the top.</summary>
    public class C1CommandDock : Panel, ISupportInitialize
    {
        public C1CommandDock() { Dock = DockStyle.Top; }

        /// <summary>
        /// These flags and Id are only stored here, so toolbars never float or redock; in
        /// C1Command, AllowFloat and the AutoDock flags decide whether toolbars in the dock can
        /// float and dock to other edges.
        /// </summary>
        public bool AllowFloat { get; set; } = true;
        public bool AutoDockBottom { get; set; } = true;
        public bool AutoDockLeft { get; set; } = true;
        public bool AutoDockRight { get; set; } = true;
        public int Id { get; set; }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
