/*
 * Holds one cell's value, style, hyperlink and the style index used when saving, and converts
 * cells to and from BIFF records. When loading, Read sends each cell record to ReadSingleCell or
 * ReadMultiCell, and both end in StoreCell. StoreCell looks the record's style index up in the
 * book's _styles list, so the XF records must already be loaded. When saving, Write relies on
 * _ixfe values and shared-string entries that C1XLBook.CreateBookStyles fills in during StartSave,
 * before the sheets are written.
 */
namespace C1.ZenraFen
{
	using System;

    /// <summary>
    /// <b>XLCell</b> represents a spreadsheet cell and contains its value.
    /// </summary>
    public class XLCell
	{
		internal object _value;
		internal XLStyle _style;
		internal string _link;
		/// <summary>
		/// Index into the book's _styles list, set during save. A value of 0 makes Write fall back
		/// to the row's style index, then the column's.
		/// </summary>
		internal int _ixfe;
		
		internal XLCell()
		{
		}

        /// <summary>
        /// Gets or sets the cell value.
        /// </summary>
        /// <remarks>
        /// <para>When the workbook is saved, the type of the value determines
        /// how the cell is stored:</para>
        /// <para>Numeric values create a numeric cell.</para>
        /// <para>A <b>DateTime</b> is stored as a numeric OLE Automation date.</para>
        /// <para>Strings create a text cell.</para>
        /// </remarks>
		public object Value
		{
            get 
            {
                return _value;
            }
            set
            {
                _value = value;
            }
        }

        /// <summary>
        /// Gets or sets the <see cref="XLStyle"/> object that controls how 
        /// this <see cref="XLCell"/> is displayed.
        /// </summary>
        public XLStyle Style
        {
            get 
            {
                return _style;
            }
            set 
            {
                _style = value;
            }
        }

        /// <summary>
        /// Gets or sets the hyperlink of this <see cref="XLCell"/>.
        /// </summary>
        /// <remarks>If the cell has no value, the hyperlink is also used as its value.</remarks>
        public string Hyperlink
        {
            get 
            {
                return _link;
            }
            set 
            {
                _link = value;
                // Only an empty cell takes the link as its value. A cell that already has a value
                // keeps it.
                if (_value == null) _value = value;
            }
        }

        //------------------------------------------------------
        #region ** I/O

		internal static void Read(XLSheet sheet, BiffReader br)
		{
			// Any record code not listed here is ignored.
			switch (br.Code)
			{
				case BiffCode.LABELSST:
				case BiffCode.FORMULA:
				case BiffCode.NUMBER:
				case BiffCode.LABEL:
				case BiffCode.BOOLERR:
				case BiffCode.BLANK:
				case BiffCode.RK:
					ReadSingleCell(sheet, br);
					break;
				case BiffCode.MULBLANK:
				case BiffCode.MULRK:
					ReadMultiCell(sheet, br);
					break;
			}
		}

		internal static void Write(XLSheet sheet, BiffWriter bw, int rowIndex, int colIndex)
		{
			// cell record            
			XLRow row = sheet.Rows[rowIndex];
			// Returns without writing when the row has no cell list, the column is past the list's
			// end, or the slot is empty.
			if (row._cells == null)
				return;
			if (colIndex >= row._cells.Count)
				return;
			XLCell cell = row._cells[colIndex] as XLCell;
			if (cell == null)
				return;


			// save optional HLINK
			if (cell.Hyperlink != null && cell.Hyperlink.Length > 0)
			{
				XLHyperlink lnk = new XLHyperlink(rowIndex, colIndex, cell.Hyperlink);
				bw.Open(BiffCode.HLINK);
				lnk.Save(bw);
				bw.Close();
			}

            // Any HLINK record has already been written at this point, so a linked cell with no
            // value and no style still keeps its link.
            if (cell.Value == null && cell.Style == null)
                return;

			// compute ixfe
			object oValue = cell.Value;
			int ixfe = cell._ixfe;
			// Example: the cell's index is 0 and the row's is 22, so 22 is used. If the row's is
			// also 0, the column's index is used.
			if (ixfe == 0)
				ixfe = sheet.Rows[rowIndex]._ixfe;
			if (ixfe == 0)
				ixfe = sheet.Columns[colIndex]._ixfe;

			// patch value types
			if (oValue == null || oValue == DBNull.Value || oValue.Equals(String.Empty))
			{
				bw.Open(BiffCode.BLANK);
				bw.Write((ushort)rowIndex);
				bw.Write((ushort)colIndex);
				bw.Write((ushort)ixfe);
				bw.Close();
			}
			else if (oValue is string)
			{
				// During save, CreateBookStyles added every non-empty string cell to the SST. A
				// string found there is written by index, and any other string is written inline
				// as LABEL.
				int ixsst = sheet.Book._sst.IndexOfValue(oValue);
				if (ixsst > -1)
				{
					// save LABELSST
					bw.Open(BiffCode.LABELSST);
					bw.Write((ushort)rowIndex);
					bw.Write((ushort)colIndex);
					bw.Write((ushort)ixfe);
					bw.Write(ixsst);
					bw.Close();
				}
				else
				{
					// save LABEL
					bw.Open(BiffCode.LABEL);
					bw.Write((ushort)rowIndex);
					bw.Write((ushort)colIndex);
					bw.Write((ushort)ixfe);
					bw.Write((string)oValue);
					bw.Close();
				}
			}
			else if (
				oValue is byte 
				|| oValue is sbyte 
				|| oValue is short 
				|| oValue is ushort 
				|| oValue is int 
				|| oValue is uint 
				|| oValue is long 
				|| oValue is ulong 
				|| oValue is float 
				|| oValue is double 
				|| oValue is decimal)
			{
				// Every numeric type is widened to double. Infinity is written as the text
				// "#DIV/0!" and NaN as "#NUM!", both as LABEL records rather than error records.
				double d = Convert.ToDouble(oValue);
				if (Double.IsInfinity(d)) oValue = "#DIV/0!";
				if (Double.IsNaN(d)) oValue = "#NUM!";				
				if (oValue is string)
				{
					bw.Open(BiffCode.LABEL);
					bw.Write((ushort)rowIndex);
					bw.Write((ushort)colIndex);
					bw.Write((ushort)ixfe);
					bw.Write((string)oValue);
					bw.Close();
				}
				else
				{
					// save NUMBER
					bw.Open(BiffCode.NUMBER);
					bw.Write((ushort)rowIndex);
					bw.Write((ushort)colIndex);
					bw.Write((ushort)ixfe);
					bw.Write(d);
					bw.Close();
				}
			}
			else if (oValue is bool)
			{
				// Writes the value byte followed by a zero flag byte, which marks a boolean.
				// ReadSingleCell reads this same layout.
				int n = ((bool)oValue ? 1 : 0);
				bw.Open(BiffCode.BOOLERR);
				bw.Write((ushort)rowIndex);
				bw.Write((ushort)colIndex);
				bw.Write((ushort)ixfe);
				bw.Write((byte)n);
				bw.Write((byte)0);
				bw.Close();
			}
			else if (oValue is DateTime)
			{
				// A DateTime is stored as a plain number. On load, StoreCell turns it back into a
				// DateTime only if its style's format looks like a date.
				oValue = ((DateTime)oValue).ToOADate();
				bw.Open(BiffCode.NUMBER);
				bw.Write((ushort)rowIndex);
				bw.Write((ushort)colIndex);
				bw.Write((ushort)ixfe);
				bw.Write((double)oValue);
				bw.Close();
			}
		}

		/// <summary>
		/// Letters searched for in the lowercased .NET format string to decide whether a number is
		/// a date or time.
		/// </summary>
		static char[] _dateTimeChars = new char[] { 'd', 'm', 'y', 's' };
		static void ReadSingleCell(XLSheet sheet, BiffReader br)
		{
			C1XLBook book = sheet.Book;
			int iRow = br.ReadUInt16();
			int iCol = br.ReadUInt16();
			int ixfe = br.ReadIXFE();
			object value = null;

			switch (br.Code)
			{
				case BiffCode.LABEL:
					value = br.ReadString();
					// Each case sets value and jumps to the BLANK case, so every record type ends
					// in the same StoreCell call. A BLANK record itself stores null.
					goto case BiffCode.BLANK;

				case BiffCode.LABELSST:
					// The 32-bit SST index is built from two words, low word first. An index
					// outside the loaded table leaves the value null.
					int ixsst = br.ReadUInt16() | (br.ReadUInt16() << 16);
					if (ixsst <= -1 || ixsst >= book._sst.Count)
						goto case BiffCode.BLANK;
					value = book._sst[ixsst];
					goto case BiffCode.BLANK;

				case BiffCode.NUMBER:
					value = br.ReadDouble();
					goto case BiffCode.BLANK;

                case BiffCode.RK:
                    value = br.ReadRK();
                    goto case BiffCode.BLANK;

				case BiffCode.FORMULA:
					{
						// Only the cached formula result is kept. The eight result bytes are
						// peeked and the position is restored. If the last word is 0xFFFF, the
						// first byte gives the result type. Otherwise the same eight bytes are
						// read again as a double.
						long lPos = br.Position;
						byte resultType = br.ReadByte();
						br.ReadByte();
						byte boolValue = br.ReadByte();
						br.ReadByte();
						br.ReadByte();
						br.ReadByte();
						ushort lastWord = br.ReadUInt16();

						// a special result type is stored in the first byte:
						// 0=STRING, 1=BOOLEAN, 2=ERROR, 3=BLANK
						br.Position = lPos;
						if (lastWord == 0xFFFF)
						{
							if (resultType == 0)
							{
								// A string result is not inside the FORMULA record. It comes in
								// the next record, which must be STRINGRESULT, or the cell is
								// stored empty.
								br.Read();
								if (br.Code != BiffCode.STRINGRESULT)
									goto case BiffCode.BLANK;
								value = br.ReadString(); // No ixfe for string results
								goto case BiffCode.BLANK;
							}
							if (resultType == 1)
							{
								value = (boolValue != 0);
								goto case BiffCode.BLANK;
							}
							if (resultType == 2)
							{
								// Error results become NaN, as BOOLERR errors do, so they are
								// saved back as "#NUM!" text.
								value = Double.NaN;
								goto case BiffCode.BLANK;
							}
							if (resultType == 3)
							{
								value = null;
								goto case BiffCode.BLANK;
							}
							// Unrecognized value
							goto case BiffCode.BLANK;
						}

						// The result is a normal number
						value = br.ReadDouble();
						goto case BiffCode.BLANK;
					}
				case BiffCode.BOOLERR:
					byte boolOrError = br.ReadByte();
					byte errorFlag = br.ReadByte();
					if (errorFlag == 0)
						value = boolOrError == 0 ? false : true;
					else
						value = Double.NaN;
					goto case BiffCode.BLANK;

				case BiffCode.BLANK:
					StoreCell(sheet, iRow, iCol, ixfe, value);
					return;
			}
		}
		static void ReadMultiCell(XLSheet sheet, BiffReader br)
		{
			int iRow = br.ReadUInt16();
			int idx = br.ReadUInt16();
			int cnt = 0;
			ushort[] ixfes = null;
			double[] RKs = null;

			switch (br.Code)
			{
				case BiffCode.MULBLANK:
					// Six bytes hold the row, first column and last column. Each MULBLANK entry is
					// a 2-byte style index. Example: _size 12 gives (12-6)/2 = 3 cells.
					cnt = (br._size - 6) / 2;
					ixfes = new ushort[cnt];
					for (int i = 0; i < cnt; i++)
						ixfes[i] = br.ReadIXFE();
					break;

				case BiffCode.MULRK:
					// Each MULRK entry is a 2-byte style index plus a 4-byte RK value. Example:
					// _size 24 gives (24-6)/6 = 3 cells.
					cnt = (br._size - 6) / 6;
					ixfes = new ushort[cnt];
					RKs = new double[cnt];
					for (int i = 0; i < cnt; i++)
					{
						ixfes[i] = br.ReadIXFE();
						RKs[i] = br.ReadRK();
					}
					break;
				default:
					return;
			}

			// The trailing last-column word is read here, but the cell count comes from the record
			// size.
			short endCol = br.ReadInt16();

			object value = null;
			for (int col = 0; col < cnt; col++)
			{
				// For MULBLANK, RKs is null, so every cell is stored with a null value.
				if (RKs != null)
					value = RKs[col];
				StoreCell(sheet, iRow, idx + col, ixfes[col], value);
			}
		}

		static void StoreCell(XLSheet sheet, int row, int col, int ixfe, object value)
		{
			// Determine if this is a date XF
            XLStyle style = sheet.Book._styles[ixfe] as XLStyle;
            // Only double values are checked. Values read from RK are also doubles, so they can
            // become dates too.
            if (value is Double && style != null)
            {
                if (style.Format != null)
                {
                    string strXL = style.Format;
                    string str = XLStyle.FormatXLToDotNet(strXL);
                    // The conversion is done when the converted format contains d, m, y or s in
                    // any case. A converted format such as 0.00 contains none of them, so the
                    // double is kept.
                    if (str.ToLower().IndexOfAny(_dateTimeChars) > -1)
                    {
                        value = DateTime.FromOADate((double)value);
                    }
                }
            }
			XLCell cell = sheet[row, col];
            // The fields are set directly, so the Hyperlink setter's value rule does not apply.
            // The style is stored even for values that are not dates.
            cell._value = value;
            cell._style = style;
		}
		#endregion
	}
}
