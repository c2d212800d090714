namespace C1.ZenraFen
{
	using System;
	using System.Collections;

    /// <summary>
    /// A collection of <see cref="XLCellRange"/> objects.
    /// </summary>
    public class XLCellRangeCollection : ICollection, IEnumerable
    {
        //--------------------------------------------------------------------------
        #region ** fields

        private XLSheet _sheet = null; 
        private ArrayList _list = null;
        #endregion

		internal XLCellRangeCollection(XLSheet sheet)
		{
			this._list	= new ArrayList();
			this._sheet	= sheet;
		}

		#region ** ICollection implementation

		int ICollection.Count
		{
			get { return _list.Count; }
		}

		bool ICollection.IsSynchronized
		{
			get { return _list.IsSynchronized; }
		}

		object ICollection.SyncRoot
		{
			get { return _list.SyncRoot; }
		}

		void ICollection.CopyTo(Array array, int index)
		{
			_list.CopyTo(array, index);
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return _list.GetEnumerator();
		}
		#endregion

        /// <summary>
        /// Returns the number of cell ranges in the collection.
        /// </summary>
        public int Count 
        {
            get { return _list.Count; }
        }

        /// <summary>
        /// Removes all of the cell ranges from the collection.
        /// </summary>
        public void Clear()
        {
            _list.Clear();
        }

        /// <summary>
        /// Gets a Boolean value indicating if the specified <see cref="XLCellRange"/>
        /// is contained in the collection.
        /// </summary>
        /// <param name="cr">The <see cref="XLCellRange"/> to look for.</param>
        /// <returns>True if the cell range belongs to this collection, false otherwise.</returns>
        public bool Contains(XLCellRange cr)
        {
            return _list.Contains(cr);
        }

        /// <summary>
        /// Returns the index of the specified cell range in the collection.
        /// </summary>
        /// <param name="cr">The <see cref="XLCellRange"/> to look for.</param>
        /// <returns>The zero-based index of the cell range object, or -1
        /// if the cell range is not found in the collection.</returns>
        public int IndexOf(XLCellRange cr)
        {
            return _list.IndexOf(cr);
        }

        /// <summary>
        /// Removes the specified cell range from the collection.
        /// </summary>
        /// <param name="cr">The <see cref="XLCellRange"/> to remove.</param>
        public void Remove(XLCellRange cr)
        {
            _list.Remove(cr);
        }

        /// <summary>
        /// Removes the cell range at the specified index.
        /// </summary>
        /// <param name="index">The zero-based index of the cell range to remove.</param>
        public void RemoveAt(int index)
        {
            _list.RemoveAt(index);
        }

        /// <summary>
        /// Adds an <see cref="XLCellRange"/> to the collection.
        /// </summary>
        /// <param name="cr">The <see cref="XLCellRange"/> to add.</param>
        /// <returns>The cell range that was added to the collection.</returns>
        public XLCellRange Add(XLCellRange cr)
        {
            return Insert(Count, cr);
        }

        /// <summary>
        /// Gets the cell range located at the specified zero-based index.
        /// </summary>
        public XLCellRange this[int index]
        {
            get { return (XLCellRange)_list[index]; }
        }

        /// <summary>
        /// Gets the sheet that owns this collection.
        /// </summary>
        public XLSheet Sheet
        {
            get { return _sheet; }
        }

        //--------------------------------------------------------------------------
        #region ** implementation

        /// <summary>
        /// Creates a new <see cref="XLCellRange"/> with the specified parameters and
        /// adds it to the collection.
        /// </summary>
        /// <param name="rowIndex">Index of first row that belongs to the range.</param>
        /// <param name="colIndex">Index of first column that belongs to the range.</param>
        /// <param name="rowCount">The number of rows in the range.</param>
        /// <param name="colCount">The number of columns in the range.</param>
        /// <returns>The cell range that was added to the collection.</returns>
        public XLCellRange Add(int rowIndex, int colIndex, int rowCount, int colCount)
        {
            // Counts become inclusive end indexes. Example: Add(2, 3, 4, 5) covers rows 2 to 5 and
            // columns 3 to 7.
            XLCellRange cr = new XLCellRange(
                rowIndex, rowIndex + rowCount - 1, colIndex, colIndex + colCount - 1);
            return Add(cr);
        }

        /// <summary>
        /// Inserts a cell range into the collection.
        /// </summary>
        public XLCellRange Insert(int index, XLCellRange cr)
        {
            // The range is rejected with null if any of its cells already falls inside a range in
            // the sheet's MergedCells. The cost grows with ranges times cells.
            for (int idx = 0; idx < _sheet.MergedCells.Count; idx++)
            {
                for (int row = cr.RowFrom; row <= cr.RowTo; row++)
                {
                    for (int col = cr.ColumnFrom; col <= cr.ColumnTo; col++)
                    {
                        if (_sheet.MergedCells[idx].Contains(row, col))
                            return null;
                    }
                }
            }
            _list.Insert(index, cr);
            return cr;
        }
        #endregion
    }

    /// <summary>
    /// This class contains the definition of a cell range and some methods to 
    /// determine if the cell or other <see cref="XLCellRange"/> falls within it.
    /// </summary>
    public class XLCellRange : IComparable
    {
        //--------------------------------------------------------------------------
        #region ** fields
        private int _rowFrom = 0;
        private int _colFrom = 0;
        private int _rowTo = 0;
        private int _colTo = 0;
        #endregion

        //--------------------------------------------------------------------------
        #region ** ctors

        /// <summary>
        /// Initializes an empty instance of the <see cref="XLCellRange"/> class.
        /// </summary>
        public XLCellRange()
        {
        }

        /// <summary>
        /// Initializes a <see cref="XLCellRange"/> instance using the given coordinates.
        /// </summary>
        public XLCellRange(int rowFrom, int rowTo, int colFrom, int colTo)
        {
            // The limits are checked on the raw end values before Adjust: at most 65536 rows and
            // 256 columns, so the largest end index is 65535 and 255.
            if (rowTo >= 65536)
                throw new ArgumentException(C1.Util.Localization.C1Localizer.GetString("Maximum number of rows exceeded (65536)."));
            if (colTo >= 256)
                throw new ArgumentException(C1.Util.Localization.C1Localizer.GetString("Maximum number of columns exceeded (256)."));

            _rowFrom = rowFrom;
            _rowTo = rowTo;
            _colFrom = colFrom;
            _colTo = colTo;
            Adjust();
        }
        #endregion

        //--------------------------------------------------------------------------
        #region ** object model
        
        /// <summary>
        /// Compares two <see cref="XLCellRange"/> instances.
        /// </summary>
        public int CompareTo(object obj)
        {
            // Equal coordinates give 0. Otherwise ranges are ordered ascending by RowFrom, then
            // ColumnFrom, RowTo and ColumnTo.
            if (_rowFrom  == ((XLCellRange)obj).RowFrom
                && _colFrom == ((XLCellRange)obj).ColumnFrom
                && _rowTo   == ((XLCellRange)obj).RowTo
                && _colTo   == ((XLCellRange)obj).ColumnTo)
                return 0;
            
            if (_rowFrom != ((XLCellRange)obj).RowFrom)
                return _rowFrom < ((XLCellRange)obj).RowFrom ? -1 : 1;
            if (_colFrom != ((XLCellRange)obj).ColumnFrom)
                return _colFrom < ((XLCellRange)obj).ColumnFrom ? -1 : 1;
            if (_rowTo != ((XLCellRange)obj).RowTo)
                return _rowTo < ((XLCellRange)obj).RowTo ? -1 : 1;

            return _colTo < ((XLCellRange)obj).ColumnTo ? -1 : 1;
        }

        /// <summary>
        /// Gets a value indicating whether the <see cref="XLCellRange"/> is empty.
        /// </summary>
        public bool IsEmpty
        {
            get
            {
                // Only a 1x1 range is empty; one that spans several rows or columns is not.
                return (RowCount <= 1 && ColumnCount <= 1);
            }
        }

        /// <summary>
        /// Gets the index of the first row in the range.
        /// </summary>
        public int RowFrom
        {
            get { return _rowFrom; }
        }

        /// <summary>
        /// Gets the index of the first column in the range.
        /// </summary>
        public int ColumnFrom
        {
            get { return _colFrom; }
        }

        /// <summary>
        /// Gets the number of rows in the range.
        /// </summary>
        public int RowCount
        {
            get { return _rowTo - _rowFrom + 1; }
        }

        /// <summary>
        /// Gets the number of columns in the range.
        /// </summary>
        public int ColumnCount
        {
            get { return _colTo - _colFrom + 1; }
        }
        
        /// <summary>
        /// Gets or sets the index of the last row in the range.
        /// </summary>
        public int RowTo
        {
            get { return _rowTo; }
            set 
            {
                _rowTo = value; 
                // Adjust runs after each change, so a RowTo below RowFrom swaps the two ends.
                Adjust();
            }
        }

        /// <summary>
        /// Gets or sets the index of the last column in the range.
        /// </summary>
        public int ColumnTo
        {
            get { return _colTo; }
            set 
            {
                _colTo = value;
                Adjust(); 
            }
        }

        /// <summary>
        /// Determines a boolean value indicating if the specified cell is contained 
        /// in this range.
        /// </summary>
        public bool Contains(int row, int col)
        {
            // Both ends are inclusive.
            if (_rowFrom <= row && _rowTo >= row && _colFrom <= col && _colTo >= col)
                return true;
            return false;
        }

        /// <summary>
        /// Determines if the <see cref="XLCellRange"/> intersects with the other 
        /// specified <see cref="XLCellRange"/>.
        /// </summary>
        public bool Intersects(XLCellRange cr)
        {
            if (_rowFrom > cr.RowTo || _rowTo < cr.RowFrom)
                return false;
            if (_colFrom > cr.ColumnTo || _colTo < cr.ColumnFrom)
                return false;
            return true;
        }
        #endregion

        //--------------------------------------------------------------------------
        #region ** implementation
        
        internal void Adjust()
        {
            // Negative values are clamped to 0, then the ends are swapped so that From <= To.
            // Example: rows (5, 2) become (2, 5), and (-3, 4) becomes (0, 4).
            if (_rowFrom < 0) _rowFrom = 0;
            if (_rowTo < 0) _rowTo = 0;
            if (_colFrom < 0) _colFrom = 0;
            if (_colTo < 0) _colTo = 0;
            if (_rowFrom > _rowTo)
            {
                int iRowTo = _rowTo;
                _rowTo = _rowFrom;
                _rowFrom = iRowTo;
            }
            if (_colFrom > _colTo)
            {
                int iColTo = _colTo;
                _colTo = _colFrom;
                _colFrom = iColTo;
            }
        }
        #endregion
    }
}
