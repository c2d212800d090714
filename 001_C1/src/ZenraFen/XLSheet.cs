using System;
using System.IO;
using System.Collections;
#if C1GRID
using C1.C1Grid;
#endif
#if MOBILE
using PELib;
#else
using System.Text;
using System.Drawing;
#endif

namespace C1.ZenraFen
{
	/// <summary>
	/// Represents an Excel sheet.
	/// </summary>
	public class XLSheet
	{
		#region Properties

		internal C1XLBook				_book;
		internal XLRowCollection		_rows;
		internal XLColumnCollection		_cols;
		internal XLCellRangeCollection	_merged;

		internal uint   _offset = 0;
		internal ushort _defRowHeight = 255;	// in twips
		internal ushort	_defColWidth = 2048;	//256*8char: internal units 
		internal short	_options = 0;
		internal string	_name;

		internal XLSheet(C1XLBook book)
		{
			if (book == null)
			{
				throw new ArgumentException(C1.Util.Localization.C1Localizer.GetString("Invalid paramter in XLSheet ctor ('book' must be non-null)."));
			}
			_book = book;
			_rows = new XLRowCollection(this);
			_cols = new XLColumnCollection(this);
			_name = NewSheetName(book);
			_merged = new XLCellRangeCollection(this);
		}

		internal XLSheet(C1XLBook book, BiffReader rc)
		{
			if (book == null)
			{
				throw new ArgumentException(C1.Util.Localization.C1Localizer.GetString("Invalid paramter in XLSheet ctor ('book' must be non-null)."));
			}
			_book = book;
			_rows = new XLRowCollection(this);
			_cols = new XLColumnCollection(this);
			_offset = rc.ReadUInt32();
			_options = rc.ReadInt16();
			_name = rc.ReadString(true);
			_merged = new XLCellRangeCollection(this);
		}

		/// <summary>
		/// The <see cref="C1XLBook"/> which contains the sheet.
		/// </summary>
		public C1XLBook Book
		{
			get { return _book; }
		}

		/// <summary>
		/// Gets or sets the name of the sheet.
		/// </summary>
		public string Name
		{
			get { return _name; }
			set 
			{
				if (_name == value)
				{
					return;
				}
				if (_book.Sheets.Contains(value))
				{
					throw new ArgumentException(C1.Util.Localization.C1Localizer.GetString("This sheet name is already in use."));
				}
				_name = value; 
			}
		}

		/// <summary>
		/// The collection of <see cref="XLRow"/> objects which represent the individual rows of the sheet.
		/// </summary>
		public XLRowCollection Rows
		{
			get { return _rows; }
		}

		/// <summary>
		/// The collection of <see cref="XLColumn"/> objects which represent the individual columns of the sheet.
		/// </summary>
		public XLColumnCollection Columns
		{
			get { return _cols; }
		}

		/// <summary>
		/// The collection of <see cref="XLCellRange"/> objects which represent
		/// the ranges of Excel cells that have been merged.
		/// </summary>
		public XLCellRangeCollection MergedCells
		{
			get { return _merged; }
		}

		/// <summary>
		/// Gets and sets the default height of the rows in the sheet. Heights
		/// are expressed in twips (1440 twips per inch).
		/// </summary>
		public int DefaultRowHeight
		{
			get { return _defRowHeight; }
			set
			{
				if (value <= 0) value = 1;
				if (value > 65535) value = 65535;
				_defRowHeight = (ushort)value;
			}
		}

		/// <summary>
		/// Gets and sets the default width of the columns in the sheet. Widths
		/// are expressed in twips (1440 twips per inch).
		/// </summary>
		public int DefaultColumnWidth
		{
			get { return (int)Math.Round((double)(_defColWidth * Book.TwipsPerChar / 256.0f), 0); }
			set 
			{
				value = (int)Math.Round(value * 256.0f / Book.TwipsPerChar, 0);
				
				if (value <= 0) value = 1;
				if (value > 65535) value = 65535;
				_defColWidth = (ushort)value;
			}	
		}

		/// <summary>Gets the cell at the specified position in the sheet, creating it if needed.</summary>
		/// <param name="rowIndex">Zero-based index of the row to access.</param>
		/// <param name="colIndex">Zero-based index of the cell to access.</param>
		/// <returns>The requested cell.</returns>
		public XLCell this[int rowIndex, int colIndex]
		{
			get
			{
				while (_rows.Count <= rowIndex) _rows.Add();
				while (_cols.Count <= colIndex) _cols.Add();
				XLRow r = _rows[rowIndex];
				if (r._cells == null)
				{
					r._cells = new ArrayList();
				}
				ArrayList a = r._cells;		// for faster access
				while (a.Count <= colIndex) a.Add(null);
				if (a[colIndex] == null)
				{
					a[colIndex] = new XLCell();
				}

				return (XLCell)a[colIndex];
			}
		}

		/// <summary>
		/// Gets the cell at the specified position in the sheet.
		/// </summary>
		/// <param name="rowIndex">Zero-based index of the row to access.</param>
		/// <param name="colIndex">Zero-based index of the column to access.</param>
		/// <returns>The requested cell or null if the cell does not exist.</returns>
		public XLCell GetCell(int rowIndex, int colIndex)
		{
			if (rowIndex >= _rows.Count) return null;
			if (colIndex >= _cols.Count) return null;
			XLRow r = this._rows[rowIndex];
			if (r == null || r._cells == null || colIndex >= r._cells.Count) return null;
			return (XLCell)r._cells[colIndex];
		}

		#endregion

		#region Rotines

		internal string NewSheetName(C1XLBook book)
		{
			int n = book.Sheets.Count;

			for (; ;)
			{
				string s = String.Format("Sheet{0}", n + 1);
				if (!book.Sheets.Contains(s))
				{
					return s;
				}
				n++;
			}
		}

		internal bool IsWorkSheet
		{
			get { return _options == 0; }
		}

		#endregion
		internal enum WindowSheetFlags : short
		{
                        Formulas        = (1 <<  0),
                        GridLines       = (1 <<  1),
                        RowColHeading   = (1 <<  2),
                        FreezePanes     = (1 <<  3),
                        Zeros           = (1 <<  4),
                        DefaultHeader   = (1 <<  5),
                        Arabic          = (1 <<  6),
                        Guts            = (1 <<  7),
                        FreezePanesNoSplit = (1 <<  8),
                        Selected        = (1 <<  9),
                        Paged           = (1 << 10),
                        PageBrkPreview  = (1 << 11),
		}

		internal static WindowSheetFlags _defaultSheetFlags =
				WindowSheetFlags.Zeros |
                WindowSheetFlags.RowColHeading |
                WindowSheetFlags.GridLines |
                WindowSheetFlags.DefaultHeader |
                WindowSheetFlags.Guts |
                WindowSheetFlags.Paged;

		#region I/O

		// used internally
		internal void Load(Stream stream)
		{
			stream.Position = _offset;
			BiffReader rc = new BiffReader(stream);
			rc.Read();
			if (rc.Code != BiffCode.BOF)
			{
				throw new ApplicationException(C1.Util.Localization.C1Localizer.GetString("Invalid File Format."));
			}
			BiffRecordBOF rec = new BiffRecordBOF(rc);
			if (rec.StreamType != StreamType.SHEET ||
				rec.IsExcel97 == false)
			{
				throw new ApplicationException(C1.Util.Localization.C1Localizer.GetString("Invalid File Format."));
			}
			for (; ; )
			{
				rc.Read();
				if (rc.Code == BiffCode.EOF) break;

				switch (rc.Code)
				{
					case BiffCode.DEFROWHEIGHT:
						rc.ReadInt16();	// reserved for future use
						_defRowHeight = rc.ReadUInt16();
						break;
					case BiffCode.DEFCOLWIDTH:	// units: 1 == character
						_defColWidth = (ushort)(rc.ReadUInt16() * 256);
						break;
					case BiffCode.STANDARDWIDTH:	// units: 1 == twips
						_defColWidth = rc.ReadUInt16();
						break;
					case BiffCode.COLINFO:
						Columns.Load(rc);
						break;
					case BiffCode.ROWINFO:
						Rows.Load(rc);
						break;
					case BiffCode.NUMBER:
					case BiffCode.BLANK:
					case BiffCode.MULBLANK:
					case BiffCode.FORMULA:
					case BiffCode.BOOLERR:
					case BiffCode.RK:
					case BiffCode.MULRK:
					case BiffCode.LABEL:
					case BiffCode.LABELSST:
						XLCell.Read(this, rc);
						break;
					case BiffCode.MERGEDCELLS:
					{
						int n = rc.ReadUInt16();
						for (int i = 0; i < n; i++)
						{
							XLCellRange rng = new XLCellRange(
								(int)rc.ReadUInt16(),
								(int)rc.ReadUInt16(),
								(int)rc.ReadUInt16(),
								(int)rc.ReadUInt16());
							_merged.Add(rng);
						}
						break;
					}
					case BiffCode.HLINK:
					{
						XLHyperlink lnk = new XLHyperlink(rc);
						for (int r = lnk._rowFirst; r <= lnk._rowLast; r++)
						{
							for (int c = lnk._colFirst; c <= lnk._colLast; c++)
							{
								this[r, c].Hyperlink = lnk._link;
							}
						}
						break;
					}
					case BiffCode.BOF:	// skip subordinate records
						for (; ; )
						{
							rc.Read();
							if (rc.Code == BiffCode.EOF) break;
						}
						break;
					case BiffCode.WINDOW2:
					{
						short flags = rc.ReadInt16();
						if ((flags & (short)WindowSheetFlags.Selected) != 0)
						{
							Book.Sheets.SelectedIndex = Book.Sheets.IndexOf(this);
						}
						break;
					}
				}
			}
		}

		// used internally
		internal void SaveCatalog(BiffWriter bw)
		{
			bw.Open(BiffCode.BOUNDSHEET);
			bw.Write(_offset);
			bw.Write(_options);
			bw.WriteShortString(_name);
			bw.Close();
		}

        /// <summary>This method is intended for internal use.</summary>
        internal void Save(Stream stream)
		{
			_offset = (uint)stream.Position;
			BiffWriter bw = new BiffWriter(stream);

			BiffRecordBOF rec = new BiffRecordBOF(StreamType.SHEET);
			rec.Save(bw);

			bw.Open(BiffCode.DEFROWHEIGHT);
			bw.Write((short)0x0013);
			bw.Write(_defRowHeight);
			bw.Close();

			bw.Open(BiffCode.DEFCOLWIDTH);
			bw.Write((ushort)(_defColWidth / 256));
			bw.Close();

			bw.Open(BiffCode.STANDARDWIDTH);
			bw.Write(_defColWidth);
			bw.Close();

			Columns.Save(bw);

			// write dimensions record:
			int rows = Rows.Count;
			int cols = Columns.Count;
			foreach (XLCellRange merged in this._merged)
			{
				rows = System.Math.Max(rows, merged.RowTo + 1);
				cols = System.Math.Max(cols, merged.ColumnTo + 1);
			}
			bw.Open(BiffCode.DIMENSIONS);
			bw.Write((int)0);
			bw.Write(rows);
			bw.Write((short)0);
			bw.Write((short)cols);
			bw.Write((short)0);
			bw.Close();

			Rows.Save(bw);
			for (int r = 0; r < Rows.Count; r ++)
			{
				for (int c = 0; c < Columns.Count; c ++)
				{
					XLCell.Write(this, bw, r, c);
				}
			}
			if (_merged != null && _merged.Count > 0)
			{
				bw.Open(BiffCode.MERGEDCELLS);
				bw.Write((short)_merged.Count);
				for (int i = 0; i < _merged.Count; i++)
				{
					XLCellRange rng = _merged[i];
					bw.Write((short)(rng.RowFrom)); 
					bw.Write((short)(rng.RowTo));
					bw.Write((short)(rng.ColumnFrom));
					bw.Write((short)(rng.ColumnTo));
				}
				bw.Close();
			}
			WindowSheetFlags flags = _defaultSheetFlags;
			if (Book.Sheets.IndexOf(this) == Book.Sheets.SelectedIndex)
			{
				flags |= WindowSheetFlags.Selected;
			}
			bw.Open(BiffCode.WINDOW2);
			bw.Write((short)flags);
			bw.Write((short)0);	// TopVisibleRow
			bw.Write((short)0);	// LeftVisibleCol
			bw.Write((int)0);	// Color: Automatic
			bw.Write((short)0);
			bw.Write((short)0);	// Zoom: 0
			bw.Write((int)0);	// reserved
			bw.Close();

			bw.Open(BiffCode.EOF);
			bw.Close();
		}
		#endregion
	}
}
