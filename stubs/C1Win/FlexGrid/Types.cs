// Stand-in for the ComponentOne C1.Win.C1FlexGrid assembly: the enums, event arguments, delegates,
// cell ranges and cell styles (with the designer string form "Name{Prop:value;...}<TAB>...") that
// the programs use. Only members the programs call are here.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid.Util.BaseControls
{
    public enum BorderStyleEnum { None, FixedSingle, Fixed3D, Light3D, XpThemes }
}

namespace C1.Win.C1FlexGrid.Classic { internal static class Placeholder { } }
namespace C1.Win.C1FlexGrid.Design { internal static class Placeholder { } }

namespace C1.Win.C1FlexGrid
{
    public enum AllowDraggingEnum { None, Columns, Rows, Both }
    public enum AllowFreezingEnum { None, Columns, Rows, Both }
    public enum AllowMergingEnum { None, Free, RestrictRows, RestrictCols, RestrictAll, FixedOnly, Spill, Nodes }
    public enum AllowResizingEnum { None, Columns, Rows, Both, ColumnsUniform, RowsUniform, BothUniform }
    public enum AllowSortingEnum { None, SingleColumn, MultiColumn }
    public enum CellStyleEnum { Normal, Alternate, Fixed, Highlight, Focus, Editor, Search, Frozen, NewRow, EmptyArea, GrandTotal, Subtotal0, Subtotal1, Subtotal2, Subtotal3, Subtotal4, Subtotal5 }
    public enum CheckEnum { None = 0, Checked = 1, Unchecked = 2 }
    [Flags] public enum ClearFlags { Content = 1, Style = 2, UserData = 4, All = 7 }
    public enum FocusRectEnum { None, Light, Heavy, Solid, Raised, Inset }
    public enum HighLightEnum { Never, Always, WithFocus }
    public enum KeyActionEnum { None, MoveDown, MoveAcross, CycleAcross }
    public enum NodeMoveEnum { Out, In, Up, Down, First, Last }
    public enum SelectionModeEnum { Default, Cell, CellRange, Row, RowRange, Column, ColumnRange, ListBox }
    public enum SubtotalPositionEnum { AboveData, BelowData }
    public enum TextAlignEnum { LeftTop, LeftCenter, LeftBottom, CenterTop, CenterCenter, CenterBottom, RightTop, RightCenter, RightBottom, GeneralTop, GeneralCenter, GeneralBottom }
    public enum TextEffectEnum { Flat, Raised, Inset }
    [Flags] public enum SortFlags { None = 0, Ascending = 1, Descending = 2 }

    public class RowColEventArgs : EventArgs
    {
        public RowColEventArgs(int row, int col) { Row = row; Col = col; }
        public int Row { get; }
        public int Col { get; }
        public bool Cancel { get; set; }
    }

    public class KeyPressEditEventArgs : KeyPressEventArgs
    {
        public KeyPressEditEventArgs(int row, int col, char keyChar) : base(keyChar) { Row = row; Col = col; }
        public int Row { get; }
        public int Col { get; }
    }

    public class BeforeMouseDownEventArgs : EventArgs
    {
        public BeforeMouseDownEventArgs(MouseButtons button, int clicks, int x, int y) { Button = button; Clicks = clicks; X = x; Y = y; }
        public MouseButtons Button { get; }
        public int Clicks { get; }
        public int X { get; }
        public int Y { get; }
        public bool Cancel { get; set; }
    }

    public class SortColEventArgs : EventArgs
    {
        public SortColEventArgs(int col, SortFlags order) { Col = col; Order = order; }
        public int Col { get; }
        public SortFlags Order { get; set; }
        public bool Cancel { get; set; }
    }

    public class RangeEventArgs : EventArgs
    {
        public RangeEventArgs(CellRange oldRange, CellRange newRange) { OldRange = oldRange; NewRange = newRange; }
        public CellRange OldRange { get; }
        public CellRange NewRange { get; }
        public bool Cancel { get; set; }
    }

    public delegate void RowColEventHandler(object sender, RowColEventArgs e);
    public delegate void KeyPressEditEventHandler(object sender, KeyPressEditEventArgs e);
    public delegate void BeforeMouseDownEventHandler(object sender, BeforeMouseDownEventArgs e);
    public delegate void SortColEventHandler(object sender, SortColEventArgs e);
    public delegate void RangeEventHandler(object sender, RangeEventArgs e);

    /// <summary>A block of cells r1..r2 x c1..c2 (normalized on use) of one grid.</summary>
    public class CellRange
    {
        /// <summary>
        /// CellRange is a class in this stub, so a copy shares r1, c1, r2 and c2 with the original,
        /// unlike ComponentOne, where CellRange is a struct and assigning it copies the fields.
        /// </summary>
        private readonly C1FlexGrid _grid;
        public int r1, c1, r2, c2;
        internal CellRange(C1FlexGrid grid, int row1, int col1, int row2, int col2)
        {
            _grid = grid; r1 = row1; c1 = col1; r2 = row2; c2 = col2;
        }
        public int TopRow => Math.Min(r1, r2);
        public int BottomRow => Math.Max(r1, r2);
        public int LeftCol => Math.Min(c1, c2);
        public int RightCol => Math.Max(c1, c2);
        public bool IsSingleCell => r1 == r2 && c1 == c2;
        public bool Contains(int row, int col) => row >= TopRow && row <= BottomRow && col >= LeftCol && col <= RightCol;

        /// <summary>Reads the top-left value; setting writes the value into every cell of the range.</summary>
        public object Data
        {
            get => _grid.GetData(TopRow, LeftCol);
            set
            {
                for (int r = TopRow; r <= BottomRow; r++)
                    for (int c = LeftCol; c <= RightCol; c++)
                        _grid.SetData(r, c, value);
            }
        }
    }

    public class CellBorder
    {
        public Color Color { get; set; } = SystemColors.ControlDark;
        public int Width { get; set; } = 1;
    }

    /// <summary>A named set of cell display settings; unset values come from the Normal style.</summary>
    public class CellStyle
    {
        internal CellStyle Parent;
        private Color? _back, _fore;
        private Font _font;
        private TextAlignEnum? _align;
        private CellBorder _border;

        internal CellStyle(string name, CellStyle parent) { Name = name; Parent = parent; }

        public string Name { get; }
        public Color BackColor { get => _back ?? Parent?.BackColor ?? SystemColors.Window; set => _back = value; }
        public Color ForeColor { get => _fore ?? Parent?.ForeColor ?? SystemColors.WindowText; set => _fore = value; }
        public Font Font { get => _font ?? Parent?.Font; set => _font = value; }
        public TextAlignEnum TextAlign { get => _align ?? Parent?.TextAlign ?? TextAlignEnum.GeneralCenter; set => _align = value; }
        public CellBorder Border
        {
            get
            {
                var from = Parent?.OwnBorder;
                return _border ?? (_border = from == null ? new CellBorder() : new CellBorder { Color = from.Color, Width = from.Width });
            }
        }
        public string Format { get; set; }
        public Type DataType { get; set; }
        public string ComboList { get; set; }
        public TextEffectEnum TextEffect { get; set; }

        internal Color? OwnBack => _back;
        internal Color? OwnFore => _fore;
        internal Font OwnFont => _font;
        internal TextAlignEnum? OwnAlign => _align;
        internal CellBorder OwnBorder => _border;

        /// <summary>Applies one "Prop:value" pair of the designer string form.</summary>
        internal void Apply(string key, string value)
        {
            // Any key other than the six below is silently ignored here, so settings such as
            // WordWrap or Margins in a style string have no effect in this stub, unlike
            // ComponentOne, which applies them.
            switch (key)
            {
                case "BackColor": BackColor = ParseColor(value); break;
                case "ForeColor": ForeColor = ParseColor(value); break;
                case "Font": Font = ParseFont(value); break;
                case "TextAlign": TextAlign = (TextAlignEnum)Enum.Parse(typeof(TextAlignEnum), value); break;
                case "Format": Format = value; break;
                // In a value like "Flat,1,ControlDark,Both", only the width and color are read;
                // the border style in the first part and the direction in the fourth are ignored
                // here, while ComponentOne applies both.
                case "Border":
                    var p = value.Split(',');
                    var b = new CellBorder();
                    if (p.Length > 1) b.Width = int.Parse(p[1].Trim(), CultureInfo.InvariantCulture);
                    if (p.Length > 2) b.Color = ParseColor(p[2]);
                    _border = b; break;
            }
        }

        internal static Color ParseColor(string s)
        {
            s = s.Trim();
            var parts = s.Split(',');
            if (parts.Length >= 3)
            {
                var n = Array.ConvertAll(parts, x => int.Parse(x.Trim(), CultureInfo.InvariantCulture));
                return parts.Length == 4 ? Color.FromArgb(n[0], n[1], n[2], n[3]) : Color.FromArgb(n[0], n[1], n[2]);
            }
            return Color.FromName(s);
        }

        // "宋体, 9pt" or "宋体, 9pt, style=Bold"
        internal static Font ParseFont(string s)
        {
            var parts = s.Split(',');
            float size = 9f;
            var style = FontStyle.Regular;
            for (int i = 1; i < parts.Length; i++)
            {
                var p = parts[i].Trim();
                if (p.StartsWith("style=", StringComparison.OrdinalIgnoreCase))
                {
                    foreach (var st in p.Substring(6).Split('|', ' '))
                        if (st.Length > 0) style |= (FontStyle)Enum.Parse(typeof(FontStyle), st, true);
                }
                else if (p.EndsWith("pt"))
                    float.TryParse(p.Substring(0, p.Length - 2), NumberStyles.Float, CultureInfo.InvariantCulture, out size);
            }
            return new Font(parts[0].Trim(), size, style);
        }
    }

    /// <summary>The grid's named styles: built-in ones (Normal, Fixed, Highlight, ...) and those added by name.</summary>
    public class CellStyleCollection
    {
        private readonly Dictionary<string, CellStyle> _styles = new Dictionary<string, CellStyle>(StringComparer.OrdinalIgnoreCase);
        internal C1FlexGrid Grid;

        public CellStyleCollection() : this(null) { }

        /// <summary>Builds the collection from the designer form: entries "Name{Key:Value;...}" separated by tabs.</summary>
        public CellStyleCollection(string definition)
        {
            var normal = new CellStyle("Normal", null);
            _styles["Normal"] = normal;
            foreach (var n in Enum.GetNames(typeof(CellStyleEnum)))
                if (n != "Normal") _styles[n] = new CellStyle(n, normal);
            Fixed.BackColor = SystemColors.Control;
            Fixed.ForeColor = SystemColors.ControlText;
            _styles["Highlight"].BackColor = SystemColors.Highlight;
            _styles["Highlight"].ForeColor = SystemColors.HighlightText;
            _styles["Frozen"].BackColor = Color.Beige;
            _styles["EmptyArea"].BackColor = SystemColors.AppWorkspace;
            if (string.IsNullOrEmpty(definition)) return;
            foreach (var entry in definition.Split('\t'))
            {
                int open = entry.IndexOf('{');
                if (open <= 0) continue;
                var name = entry.Substring(0, open).Trim();
                var style = _styles.TryGetValue(name, out var s) ? s : (_styles[name] = new CellStyle(name, normal));
                foreach (var pair in entry.Substring(open + 1).TrimEnd('}').Split(';'))
                {
                    int colon = pair.IndexOf(':');
                    if (colon > 0) style.Apply(pair.Substring(0, colon).Trim(), pair.Substring(colon + 1));
                }
            }
        }

        public CellStyle this[string name] => _styles.TryGetValue(name, out var s) ? s : null;
        public CellStyle this[CellStyleEnum style] => _styles[style.ToString()];
        public CellStyle Normal => _styles["Normal"];
        public CellStyle Fixed => _styles["Fixed"];
        internal CellStyle Highlight => _styles["Highlight"];
        internal CellStyle Focus => _styles["Focus"];
        internal CellStyle Frozen => _styles["Frozen"];
        internal CellStyle EmptyArea => _styles["EmptyArea"];

        /// <summary>Adds a style based on Normal; an existing name gives back the style already held.</summary>
        public CellStyle Add(string name)
        {
            if (!_styles.TryGetValue(name, out var s)) _styles[name] = s = new CellStyle(name, Normal);
            return s;
        }

        internal CellStyle NewUnnamed() => new CellStyle("", Normal);
    }
}
