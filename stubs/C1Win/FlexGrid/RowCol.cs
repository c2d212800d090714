// Stand-in for the ComponentOne C1.Win.C1FlexGrid rows and columns: RowCol, Row, Column, their
// collections, and the outline tree (Node, GridTree). Cell values live in the Row objects keyed by
// Column, so inserting or removing rows and columns keeps every value with its cell.
using System;
using System.Collections.Generic;

namespace C1.Win.C1FlexGrid
{
    public abstract class RowCol
    {
        internal readonly C1FlexGrid Grid;
        internal int _index;
        internal int _size = -1;
        private CellStyle _style;
        private string _caption;
        private bool _visible = true;

        internal RowCol(C1FlexGrid grid) { Grid = grid; }

        public int Index => _index;
        public bool AllowEditing { get; set; } = true;
        public bool AllowResizing { get; set; } = true;
        public bool AllowSorting { get; set; } = true;
        public bool AllowMerging { get; set; }
        public string ComboList { get; set; }
        public Type DataType { get; set; }
        public string Format { get; set; }
        public string Name { get; set; }
        public object UserData { get; set; }
        public TextAlignEnum TextAlign { get => _textAlign ?? Grid.Styles.Normal.TextAlign; set { _textAlign = value; Grid.Invalidate(); } }
        internal TextAlignEnum? _textAlign;
        public bool Visible { get => _visible; set { _visible = value; Grid.LayoutChanged(); } }

        /// <summary>The style of the whole row or column, made on first use.</summary>
        public CellStyle Style
        {
            get => _style ?? (_style = Grid.Styles.NewUnnamed());
            set { _style = value; Grid.Invalidate(); }
        }
        internal CellStyle StyleOrNull => _style;

        /// <summary>Text shown in the first fixed cell of the row/column.</summary>
        public string Caption
        {
            get => CaptionCell() ? Convert.ToString(this is Row ? Grid.GetData(_index, 0) : Grid.GetData(0, _index)) : _caption;
            set
            {
                _caption = value;
                if (!CaptionCell()) return;
                if (this is Row) Grid.SetData(_index, 0, value); else Grid.SetData(0, _index, value);
            }
        }
        private bool CaptionCell() => this is Row ? Grid.Cols.Fixed > 0 && Grid.Cols.Count > 0 : Grid.Rows.Fixed > 0 && Grid.Rows.Count > 0;

        public abstract object this[int index] { get; set; }
    }

    public class Row : RowCol
    {
        internal readonly Dictionary<Column, object> Data = new Dictionary<Column, object>();
        internal Dictionary<Column, CellStyle> Styles;
        internal Dictionary<Column, CheckEnum> Checks;
        internal bool IsNode;
        internal int Level;
        internal bool Collapsed;   // node closed: its descendants are hidden
        internal bool HiddenByTree;
        private Node _node;

        internal Row(C1FlexGrid grid) : base(grid) { }

        public int Height { get => _size; set { _size = value; Grid.LayoutChanged(); } }
        internal int HeightDisplay => !Visible || HiddenByTree ? 0 : _size >= 0 ? _size : Grid.Rows.DefaultSize;
        /// <summary>The row's own node, or for a plain row the node above that holds it (null if none).</summary>
        public Node Node
        {
            get
            {
                if (IsNode) return _node ?? (_node = new Node(this));
                for (int i = _index - 1; i >= Grid.Rows.Fixed; i--)
                    if (Grid.Rows[i].IsNode) return Grid.Rows[i].Node;
                return null;
            }
        }

        public override object this[int col] { get => Grid.GetData(_index, col); set => Grid.SetData(_index, col, value); }

        public void Clear(ClearFlags flags) => Grid.Clear(flags, _index, 0, _index, Grid.Cols.Count - 1);
    }

    public class Column : RowCol
    {
        internal Column(C1FlexGrid grid) : base(grid) { }

        /// <summary>
        /// An unset width reads as Cols.DefaultSize in this stub, unlike C1FlexGrid, where Width
        /// reads -1 when the column uses the default width and WidthDisplay gives the size in use.
        /// </summary>
        public int Width { get => _size >= 0 ? _size : Grid.Cols.DefaultSize; set { _size = value; Grid.LayoutChanged(); } }
        public int WidthDisplay { get => Visible ? Width : 0; set => Width = value; }
        public TextAlignEnum TextAlignFixed { get => _alignFixed ?? Grid.Styles.Fixed.TextAlign; set => _alignFixed = value; }
        internal TextAlignEnum? _alignFixed;

        public override object this[int row] { get => Grid.GetData(row, _index); set => Grid.SetData(row, _index, value); }
    }

    /// <summary>Shared list logic of the row and column collections.</summary>
    public abstract class RowColCollection<T> where T : RowCol
    {
        internal readonly C1FlexGrid Grid;
        internal readonly List<T> List = new List<T>();
        private int _fixed;

        internal RowColCollection(C1FlexGrid grid) { Grid = grid; }
        internal abstract T Create();

        public T this[int index] => List[index];

        public int Count
        {
            get => List.Count;
            set
            {
                Grid.FinishEditing();
                if (value < 0) value = 0;
                if (value < List.Count) List.RemoveRange(value, List.Count - value);
                while (List.Count < value) List.Add(Create());
                Renumber(0);
                Grid.CountsChanged();
            }
        }

        public int Fixed { get => _fixed; set { _fixed = value; Grid.CountsChanged(); } }
        public int Frozen { get; set; }
        public int DefaultSize { get; set; }

        public T Add() => Insert(List.Count);

        public T Insert(int index)
        {
            Grid.FinishEditing();
            var item = Create();
            List.Insert(index, item);
            Renumber(index);
            Grid.CountsChanged();
            return item;
        }

        /// <summary>Removes the row/column at index and gives it back.</summary>
        public T Remove(int index)
        {
            var item = List[index];
            RemoveRange(index, 1);
            return item;
        }

        public void RemoveRange(int index, int count)
        {
            Grid.FinishEditing();
            List.RemoveRange(index, count);
            Renumber(index);
            Grid.CountsChanged();
        }

        internal void Renumber(int from)
        {
            for (int i = from; i < List.Count; i++) List[i]._index = i;
        }
    }

    public class RowCollection : RowColCollection<Row>
    {
        internal RowCollection(C1FlexGrid grid) : base(grid) { DefaultSize = 18; }
        internal override Row Create() => new Row(Grid);

        /// <summary>Inserts a tree node row at the given level.</summary>
        public Node InsertNode(int index, int level)
        {
            var row = Insert(index);
            row.IsNode = true;
            row.Level = level;
            Grid.TreeChanged();
            return row.Node;
        }
    }

    public class ColumnCollection : RowColCollection<Column>
    {
        internal ColumnCollection(C1FlexGrid grid) : base(grid) { DefaultSize = 75; }
        internal override Column Create() => new Column(Grid);
    }

    /// <summary>The grid's outline: which column shows the tree.</summary>
    public class GridTree
    {
        private readonly C1FlexGrid _grid;
        private int _column = -1;
        internal GridTree(C1FlexGrid grid) { _grid = grid; }
        public int Column { get => _column; set { _column = value; _grid.Invalidate(); } }
        public int Indent { get; set; } = 12;
    }

    /// <summary>A node row of the outline tree; its children are the node rows below it with a higher level.</summary>
    public class Node
    {
        internal Node(Row row) { Row = row; }
        public Row Row { get; }
        private RowCollection Rows => Row.Grid.Rows;

        public int Level
        {
            get => Row.Level;
            set
            {
                int delta = value - Row.Level, end = BlockEnd();
                for (int i = Row.Index; i < end; i++) Rows[i].Level += delta;
                Row.Grid.TreeChanged();
            }
        }

        public bool Expanded
        {
            get => !Row.Collapsed;
            set { Row.Collapsed = !value; Row.Grid.TreeChanged(); }
        }

        /// <summary>Number of direct child nodes.</summary>
        public int Children
        {
            get
            {
                int n = 0, end = BlockEnd();
                for (int i = Row.Index + 1; i < end; i++)
                    if (Rows[i].IsNode && Rows[i].Level == Row.Level + 1) n++;
                return n;
            }
        }

        // First row index after this node and its descendants.
        internal int BlockEnd()
        {
            int i = Row.Index + 1;
            while (i < Rows.Count && (!Rows[i].IsNode || Rows[i].Level > Row.Level)) i++;
            return i;
        }

        private Node PrevSibling()
        {
            for (int i = Row.Index - 1; i >= Rows.Fixed; i--)
            {
                var r = Rows[i];
                if (!r.IsNode) continue;
                if (r.Level < Row.Level) return null;
                if (r.Level == Row.Level) return r.Node;
            }
            return null;
        }

        private Node NextSibling()
        {
            int i = BlockEnd();
            return i < Rows.Count && Rows[i].Level == Row.Level ? Rows[i].Node : null;
        }

        // Moves this node's block of rows to start at row index 'to' (counted before removal).
        private void MoveBlock(int to)
        {
            int from = Row.Index, count = BlockEnd() - from;
            var block = Rows.List.GetRange(from, count);
            Rows.List.RemoveRange(from, count);
            if (to > from) to -= count;
            Rows.List.InsertRange(to, block);
            Rows.Renumber(0);
        }

        public void Move(NodeMoveEnum how)
        {
            var grid = Row.Grid;
            switch (how)
            {
                case NodeMoveEnum.Up: { var p = PrevSibling(); if (p != null) MoveBlock(p.Row.Index); break; }
                case NodeMoveEnum.Down: { var n = NextSibling(); if (n != null) MoveBlock(n.BlockEnd()); break; }
                case NodeMoveEnum.First: { Node p, first = null; for (p = PrevSibling(); p != null; p = p.PrevSibling()) first = p; if (first != null) MoveBlock(first.Row.Index); break; }
                case NodeMoveEnum.Last: { Node n, last = null; for (n = NextSibling(); n != null; n = n.NextSibling()) last = n; if (last != null) MoveBlock(last.BlockEnd()); break; }
                case NodeMoveEnum.In: if (PrevSibling() != null) Level = Level + 1; break;
                case NodeMoveEnum.Out:
                    if (Level > 0)
                    {
                        // Becomes the parent's next sibling: moves below the parent's remaining children.
                        int lvl = Level, i = BlockEnd();
                        while (i < Rows.Count && (!Rows[i].IsNode || Rows[i].Level >= lvl)) i++;
                        MoveBlock(i);
                        Level = lvl - 1;
                    }
                    break;
            }
            grid.Row = Row.Index;
            grid.TreeChanged();
        }
    }
}
