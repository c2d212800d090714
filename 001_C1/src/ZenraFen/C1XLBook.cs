namespace C1.ZenraFen
{
    using System;
    using System.Collections;
    using System.Collections.Specialized;
    using System.ComponentModel;
    using System.Drawing;
    using System.IO;
    using System.Runtime.CompilerServices;
    using C1.ZenraFen.Design;
    using System.Data;

    /// <summary>
    /// <b>C1XLBook</b> represents an Excel Workbook and contains the 
    /// <see cref="XLSheet">worksheets</see> that hold the data.
    /// </summary>
    /// <remarks>
    /// <para>You can save a <b>C1XLBook</b>
    /// to an Excel-compatible file using the <see cref="Save"/> method, and then open
    /// the file using Excel.</para>
    /// <para>You may also read Excel documents using the 
    /// <b>C1XLBook</b> object, but note that formulas are
    /// not supported. That means that if you open a file, modify it, then save it, any
    /// formulas contained in the original file will be lost.</para>
    /// <para>The workbook always contains at least one sheet in its
    /// <see cref="Sheets"/> collection. You can then populate the
    /// <see cref="XLSheet">XLSheets</see> and <see cref="XLRow">XLRows</see>
    /// using an straightforward indexing syntax.</para> 
    /// </remarks>
    [			 
    ToolboxBitmap(typeof(C1XLBook)),
	Designer(typeof(C1XLBookDesigner)),
	LicenseProvider(typeof(C1.Win.ProviderInfo))
	]
	public partial class C1XLBook : System.ComponentModel.Component
	{
		/// <summary>
		/// Twips of one average digit width in the default font. It is set by the DefaultFont
		/// setter and read through TwipsPerChar.
		/// </summary>
		internal int _twipsPerChar;
		internal XLSheetCollection _sheets;
		internal ListDictionary _formats;
		/// <summary>
		/// Shared string table. It is filled only while loading or saving and emptied again
		/// afterwards.
		/// </summary>
		internal SharedStringTable _sst;
		/// <summary>
		/// XF records in file order. A cell's ixfe is an index into this list.
		/// </summary>
		internal ArrayList _styles;
		internal ArrayList _nStyles;
		internal ArrayList _fonts;
		internal XLFont _defaultFont;
		internal string _author;

		// Max BIFF8 record size allowed (8224 bytes).
		internal const int MAXBIFFLEN = 8224;
		// Save the use of forward-declared strings.
		internal const bool SAVESST = true;

		//---------------------------------------------------------------------------
		#region ** ctor

		/// <summary>
		/// Initializes a new instance of a <see cref="C1XLBook"/>.
		/// </summary>
		public C1XLBook()
		{
			// License check runs before any state exists. Clear then builds the workbook state.
			C1.Win.ProviderInfo.Validate(typeof(C1XLBook), this);
			Clear();
		}

        /// <summary>
        /// Gets the collection of sheets in the workbook.
        /// </summary>
		[Browsable(false)]
		public XLSheetCollection Sheets
		{
			get { return _sheets; }
		}

        /// <summary>
        /// Gets or sets the default font used to display data in cells.
        /// </summary>
		[Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public Font DefaultFont
		{ 
			get 
			{ 
				return _defaultFont.Font;
			}
			set
			{ 
				// A null font falls back to Arial 10 so that _defaultFont is never null.
				if (value == null) value = new Font("Arial", 10);
				_defaultFont = new XLFont(value, Color.Black);
				// Rough first estimate. The measured value below replaces it.
				_twipsPerChar = (int)(value.Size * 20 * 0.55f);
				using (Graphics g = Graphics.FromHwnd(IntPtr.Zero))
				{
					string test = "01213456789";
					float w = g.MeasureString(test, value, PointF.Empty, StringFormat.GenericTypographic).Width;
					// Average digit width in twips, minus one. Example: an 11-character width of
					// 77 px at 96 dpi gives 1155 twips, so 1155 / 11 - 1 = 104.
					_twipsPerChar = PixelsToTwips(w)/test.Length - 1;
				}
			}
		}
		#endregion
		#region ** ICollection

        /// <summary>
        /// Removes all sheets and cells from the workbook and initializes 
        /// the object state.
        /// </summary>
		public void Clear()
		{
			// Reset leaves no sheets. Adding one keeps the rule that the book always holds at
			// least one sheet.
			Reset();
			Sheets.Add();
		}
		#endregion
		#region ** file access

        /// <summary>
        /// Loads an Excel document from a compound file stored on disk into the current workbook.
        /// </summary>
        /// <param name="fileName">Name of the Excel file to load.</param>
		public void Load(string fileName)
		{
			Load(fileName, true);
		}

        /// <summary>
        /// Loads an Excel document from a compound file stored on disk into the current workbook.
        /// </summary>
        /// <param name="fileName">Name of the Excel file to load.</param>
        /// <param name="fillSheets">Fill the contents of the sheet (Rows, Cells, Columns).</param>
		public void Load(string fileName, bool fillSheets)
		{
			// StartLoad empties the font, style and string lists so the file's records start at
			// index 0.
			StartLoad();
			using(C1OleStorage cs = C1OleStorage.Open(fileName))
			using(C1OleStream st = cs.OpenStream("Workbook"))
			{
				Load(st, fillSheets);
			}
			// FinishLoad runs only after a full load, because it needs XF #0 from the file. A
			// catalog-only load keeps the loaded tables.
			if (fillSheets)
				FinishLoad();
		}

        /// <summary>
        /// Saves the current workbook to a compound file on disk.
        /// </summary>
        /// <param name="fileName">Name of the Excel file to save.</param>
		public void Save(string fileName)
		{
			// Zero sheets is rejected before StartSave changes any state or a file is created.
			if (Sheets.Count == 0)
			{
				Throw("Cannot save empty book (need at least one sheet).", true);
			}
			// StartSave rebuilds formats, fonts, styles and the SST from the sheets. FinishSave
			// discards them again.
			StartSave();

			// build book doc
			using(C1OleStorage ws = C1OleStorage.Create(fileName))
			using(C1OleStream st = ws.CreateStream("Workbook"))
			{
				// save Workbook
				// (this will call all sheets to save their contents, including BOFs and EOFs)
				Save(st);
			}

			FinishSave();
		}
		#endregion
		#region ** static helpers

		static PointF _dpi = Point.Empty;

		static PointF GetDpi()
		{
			// Screen resolution, measured once and kept in _dpi.
			if (_dpi.IsEmpty)
				using (Graphics g = Graphics.FromHwnd(IntPtr.Zero))
					_dpi = new PointF(g.DpiX, g.DpiY);
			return _dpi;
		}

        /// <summary>
        /// Converts distance expressed in device-independent pixels to 
        /// distance expressed in twips.
        /// </summary>
		public static int PixelsToTwips(double pix)
		{
			PointF dpi = GetDpi();
			// 1440 twips per inch. Example: at 96 dpi, 10 px gives 10 * 1440 / 96 = 150 twips.
			return (int)((pix * 1440) / dpi.X);
		}

        /// <summary>
        /// Converts distance expressed in twips to distance expressed in
        /// device-independent pixels.
        /// </summary>
		public static int TwipsToPixels(double twip)
		{
			PointF dpi = GetDpi();
			// Inverse of PixelsToTwips. Example: at 96 dpi, 150 twips gives 10 px. Both methods
			// truncate toward zero.
			return (int)((twip / 1440) * dpi.X);
		}
		#endregion
		#region ** core

		internal void Reset()
		{
			_sst = new SharedStringTable();
			_styles = new ArrayList();
			_nStyles = new ArrayList();
			_sheets = new XLSheetCollection(this);
			// Setting DefaultFont here also recomputes _twipsPerChar and creates _defaultFont
			// before it is added as font #0.
			DefaultFont = new Font("Arial", 10);
			_formats = new ListDictionary();
			// The built-in number formats are always present, so FORMAT records only need to add
			// or override entries.
			IDictionary fmts = GetBuiltInFormats();
			foreach (short iFmt in fmts.Keys)
				_formats[iFmt] = fmts[iFmt];
			_fonts = new ArrayList();
			_fonts.Add(_defaultFont);
		}

		internal int TwipsPerChar
		{
			get { return _twipsPerChar; }
		}

		internal void Throw(string msg)
		{
			Throw(msg, false);
		}
		internal void Throw(string msg, bool badArgument)
		{
			// The message is localized before it is thrown. Argument errors become
			// ArgumentException; everything else becomes ApplicationException.
			msg = C1.Util.Localization.C1Localizer.GetString(msg);
			if (badArgument)
				throw new ArgumentException(msg);
			throw new ApplicationException(msg);
		}

		//--------------------------------------------------------------------------
		#region ** Load Document

		void Load(Stream stream, bool fillSheets)
		{
			BiffReader br = new BiffReader(stream);
			br.Read();
			// The stream must start with a globals BOF for Excel 97 (BIFF8). Anything else is
			// rejected before any record is applied.
			if (br.Code != BiffCode.BOF)
			{
				Throw("Invalid File Format.");
			}

			BiffRecordBOF bof = new BiffRecordBOF(br);
			if (bof.StreamType != StreamType.GLOBALS || !bof.IsExcel97)
			{
				Throw("Invalid File Format.");
			}

			for (br.Read(); br.Code != BiffCode.EOF; br.Read())
			{
				// In catalog-only mode just BOUNDSHEET records are handled, so only the sheet list
				// is built.
				if (!fillSheets && br.Code != BiffCode.BOUNDSHEET)
					continue;

				switch (br.Code)
				{
					case BiffCode.WRITEACCESS:
						// TrimEnd with an empty array trims white space, which removes the padding
						// written on save.
						_author = br.ReadString().TrimEnd(new char[0]);
						break;
					case BiffCode.FONT:
						XLFont font = new XLFont(br);
						_fonts.Add(font);
						// The file never stores font index 4. When the fifth font is read, adding
						// it a second time shifts the later fonts so that file font indexes line
						// up with this list.
						if (_fonts.Count == 5) // fill in the omitted font #4
							_fonts.Add(font);
						break;
					case BiffCode.FORMAT:
						short iFormat		= br.ReadInt16();
						string strFormat	= br.ReadString();
						// A FORMAT record with a built-in index replaces the built-in string.
						_formats[iFormat]	= strFormat;
						break;
					case BiffCode.XF:
						XLStyle style = new XLStyle(this, br);
						_styles.Add(style);
						break;
					case BiffCode.STYLE:
						BiffRecordStyle st	= new BiffRecordStyle(br);
						_nStyles.Add(st);
						break;
					case BiffCode.SST:
						// Only the last SST record seen is kept.
						_sst.Clear();
						_sst.Load(br);
						break;
                    case BiffCode.BOUNDSHEET:
						XLSheet sheet = new XLSheet(this, br);
						// Only worksheets are added. Other sheet types are skipped, so their
						// substreams are never loaded.
						if (!sheet.IsWorkSheet)
							continue;
						_sheets.Add(sheet);
						break;
					case BiffCode.BOF:
						// skip ahead to end of substream
						do
						{
							br.Read();
						}
						while (br.Code != BiffCode.EOF);
						break;
				}
			}

			// don't load sheets?
			if (!fillSheets)
				return;

			// load workbook contents
			foreach (XLSheet sheet in _sheets)
			{
				// Each sheet reads its own substream from the shared stream.
				sheet.Load(stream);
			}
		}
		void StartLoad()
		{
			Reset();
			_fonts.Clear();
			_sst.Clear();
			_styles.Clear();
			_nStyles.Clear();
		}
		void FinishLoad()
		{
			// After loading, the default font comes from XF #0. This throws if the file had no XF
			// records.
			XLStyle st = (XLStyle)_styles[0];
			DefaultFont = st.Font;
			_fonts.Clear();
			_formats.Clear();
			_sst.Clear();
			_styles.Clear();
			_nStyles.Clear();
		}
		#endregion
		#region ** Save Document
		
		void Save(Stream stream)
		{
			if (Sheets.Count == 0)
			{
				Throw("Cannot save empty book (need at least one sheet).", true);
			}

			BiffWriter bw = new BiffWriter(stream);

			//-------------------------------------------------------
			// BOOK LEVEL RECORDS
			//-------------------------------------------------------

			// BOF (for book)
			BiffRecordBOF bof = new BiffRecordBOF(StreamType.GLOBALS);
			bof.Save(bw);

			// WRITEACCESS (contains user name)
			if (_author != null && _author.Length > 0)
			{
				bw.Open(BiffCode.WRITEACCESS);
				string author = _author;
				// Shorter strings are padded with spaces to 109 characters.
				if (author.Length < 109) // pad string, otherwise Excel fails
					author += new string(' ', 109 - author.Length);
				bw.Write(author);
				bw.Close();
			}

			// WINDOW1
			bw.Open(BiffCode.WINDOW1);
			bw.Write((short)100);						// = horizontal window position x-twips
			bw.Write((short)100);						// = vertical window position x-twips
			bw.Write((short)9000);						// = window width x-twips
			bw.Write((short)8000);						// = window height x-twips
			bw.Write((short)0x38);						// options bits
			// The selected tab is written here. All other window values are fixed.
			bw.Write((short)Sheets.SelectedIndex);		// 0-based index of the selected sheet tab
			bw.Write((short)0);							// 0-based index into Book.Worksheets of the first tab in the visible tab bar
			bw.Write((short)1);							// number of selected worksheet tabs
			bw.Write((short)600);						// width of worksheet tab bar in 1/1000
			bw.Close();

			// FONTs (font #4 is omitted)
			for (int i = 0; i < _fonts.Count; i++)
			{
				// Skipping index 4 mirrors the load side, where the fifth font is duplicated.
				if (i != 4) // omit font #4
					((XLFont)_fonts[i]).Save(bw);
			}

			// FORMATs
			foreach (short iFormat in _formats.Keys)
			{
				// Only custom formats (index 164 and up) are written. Lower indexes are built in
				// and are not written.
				if (iFormat >= 0xA4)
				{
					bw.Open(BiffCode.FORMAT);
					bw.Write(iFormat);
					bw.Write((string)_formats[iFormat]);
					bw.Close();
				}
			}

			// STYLEs
			foreach (XLStyle style in _styles)
			{
				style.Save(bw);
			}
			foreach (BiffRecordStyle rec in _nStyles)
			{
				rec.Save(bw);
			}

			// write static SST now (some of the records have forward references to it)
			if (_sst.Count > 0)
			{
				_sst.Save(bw);
			}

			//-----------------------------------------------
			// 2. sheets= BOF,...(data)...,EOF

			long lBookCatalogStart = stream.Position;

			// write a bogus catalog
			foreach (XLSheet sheet in _sheets)
				sheet.SaveCatalog(bw);

			// write book EOF
			bw.Open(BiffCode.EOF);
			bw.Close();

			// write the sheets
			foreach (XLSheet sheet in _sheets)
			{
				sheet.Save(stream);
			}

			// update the catalog
			stream.Position = lBookCatalogStart;
			foreach (XLSheet sheet in _sheets)
				sheet.SaveCatalog(bw);
		}

		void StartSave()
		{
			// Formats are reset to the built-ins on every save, so formats kept from a load are
			// dropped.
			_formats.Clear();
			IDictionary fmts = GetBuiltInFormats();
			foreach (short iFmt in fmts.Keys)
				_formats[iFmt]	= fmts[iFmt];

			// include five copies of the normal font (font #4 is omitted when saving)
			_fonts.Clear();
			// Five copies of the default font, because the save loop skips index 4.
			_fonts.Add(_defaultFont);
			_fonts.Add(_defaultFont);
			_fonts.Add(_defaultFont);
			_fonts.Add(_defaultFont);
			_fonts.Add(_defaultFont);

			// include built-in styles
			_nStyles.Clear();
			_nStyles.Add(new BiffRecordStyle(0xFFFF8010, 3, 0xFF)); // "Comma"
			_nStyles.Add(new BiffRecordStyle(0xFFFF8011, 6, 0xFF)); // "Comma [0]"
			_nStyles.Add(new BiffRecordStyle(0xFFFF8012, 4, 0xFF)); // "Currency"
			_nStyles.Add(new BiffRecordStyle(0xFFFF8013, 7, 0xFF)); // "Currency [0]"
			_nStyles.Add(new BiffRecordStyle(0xFFFF8000, 0, 0xFF)); // "Normal"
			_nStyles.Add(new BiffRecordStyle(0xFFFF8014, 5, 0xFF)); // "Percent"
			// XFs 0 to 20 are fixed and in this order, ahead of any cell styles. GetStyleIndex
			// appends after them, so user styles start at 21.
			_styles.Clear();

			// XFs for plain cell variations first (0-20)
			_styles.Add(new XLStyle(this,  0,  0,  -11, 0x0fc));	// default normal xf            xf=0
			_styles.Add(new XLStyle(this,  1,  0,  -11, 0x008));	// normal decimal               xf=1
			_styles.Add(new XLStyle(this,  1,  0,  -11, 0x008));	//  0.00                        xf=2
			_styles.Add(new XLStyle(this,  2,  0,  -11, 0x008));	//  #,##0                       xf=3
			_styles.Add(new XLStyle(this,  2,  0,  -11, 0x008));	//  #,##0.00                    xf=4
			for (int i = 5; i <= 14; i++)
				_styles.Add(new XLStyle(this, 0, 0, -11, 0x008));	// compliance XFs				xf=5
			_styles.Add(new XLStyle(this, 0, 0, 1, 0));				// default style format xf      xf=15
			_styles.Add(new XLStyle(this, 1, 43, -11, 0x004));		//  43=_(* #,##0.00_); etc      xf=16
			_styles.Add(new XLStyle(this, 1, 41, -11, 0x004));		//  41=_(* #,##0_)             xf=17
			_styles.Add(new XLStyle(this, 1, 44, -11, 0x004));		//  44=_("$"* #,##0.00_)       xf=18
			_styles.Add(new XLStyle(this, 1, 42, -11, 0x004));		//  42=_("$"* #,##0_)          xf=19
			_styles.Add(new XLStyle(this, 1, 9, -11, 0x004));		//  9=0%                        xf=20

			// The SST is rebuilt from the cell values by CreateBookStyles.
			_sst.Clear();

			//-----------------------------------------
			// collect cell styles and strings

			CreateBookStyles();

		}

		void FinishSave()
		{
			_fonts.Clear();
			_formats.Clear();
			_sst.Clear();
			_styles.Clear();
			_nStyles.Clear();
		}

		/// <summary>
		/// Create XL compatible XF's.
		/// </summary>
		void CreateBookStyles()
		{
			// Assigns an ixfe to every row, column and cell style and collects non-empty strings
			// into the SST. This must run before Save, because Write reads _ixfe and the SST
			// index.
			foreach(XLSheet sheet in Sheets)
			{
				// column styles
				for (int c = 0; c < sheet.Columns.Count; c++)
				{
					XLColumn col = sheet.Columns[c];
					if (col == null) continue;
					col._ixfe = GetStyleIndex(col.Style);
				}
				for (int r = 0; r < sheet.Rows.Count; r++)
				{
					XLRow row = sheet.Rows[r];
					if (row == null) continue;
					if (row._cells == null) continue;
					// row style
					row._ixfe = GetStyleIndex(row.Style);
					for(int c = 0; c < row._cells.Count; c++)
					{
						XLCell cell = (XLCell)row._cells[c];
						if (cell != null)
						{
							// cell style
							cell._ixfe = GetStyleIndex(cell.Style);
							// Empty strings are not added to the SST. Write saves them as BLANK.
							if (cell.Value != null && cell.Value is string && ((string)cell.Value).Length > 0)
							{
								// add to SST
								_sst.Add((string)cell.Value);
							}
						}
					}
				}
			}
		}
		int GetStyleIndex(XLStyle style)
		{
			// Equal styles share one XF, so repeated styles do not grow the list.
			int ix = GetExistingStyleIndex(style);
			if (ix >= 0)
				return ix;
			
			// create the style
			style.UpdateBiff();

			_styles.Add(style);
			return _styles.Count - 1;
		}
		int GetExistingStyleIndex(XLStyle style)
		{
			if (style == null)
				return 0;
			for(int i = 0; i < _styles.Count; i++)
			{
				if (style.Equals(_styles[i]))
					return i;
			}
			return -1;
		}

		static IDictionary _fmtBuiltIns = null;
		static IDictionary GetBuiltInFormats()
		{
			IDictionary d = _fmtBuiltIns;
			// Built once and cached in a static, shared by every workbook. Callers copy the
			// entries and do not modify the cache.
			if (d == null)
			{
				d = new ListDictionary();
				d.Add((short)0,  "");
				d.Add((short)1,  "0");
				d.Add((short)2,  "0.00");
				d.Add((short)3,  "#,##0");
				d.Add((short)4,  "#,##0.00");
				d.Add((short)5,  "\"$\"#,##0_);(\"$\"#,##0)");
				d.Add((short)6,  "\"$\"#,##0_);[Red](\"$\"#,##0)");
				d.Add((short)7,  "\"$\"#,##0.00_);(\"$\"#,##0.00)");
				d.Add((short)8,  "\"$\"#,##0.00_);[Red](\"$\"#,##0.00)");
				d.Add((short)9,  "0%");
				d.Add((short)10, "0.00%");
				d.Add((short)11, "0.00E+00");
				d.Add((short)14, "M/D/YY");
				d.Add((short)15, "D-MMM-YY");
				d.Add((short)16, "D-MMM");
				d.Add((short)17, "MMM-YY");
				d.Add((short)18, "h:mm AM/PM");
				d.Add((short)19, "h:mm:ss AM/PM");
				d.Add((short)20, "H:mm");
				d.Add((short)21, "H:mm:ss");
				d.Add((short)22, "M/D/YY H:mm");
				d.Add((short)37, "_(#,##0_);(#,##0)");
				d.Add((short)38, "_(#,##0_);[Red](#,##0)");
				d.Add((short)39, "_(#,##0.00_);(#,##0.00)");
				d.Add((short)40, "_(#,##0.00_);[Red](#,##0.00)");
				d.Add((short)41, "_(* #,##0_);_(* (#,##0);_(* \"-\"_);_(@_)");
				d.Add((short)42, "_(\"$\"* #,##0_);_(\"$\"* (#,##0);_(\"$\"* \"-\"_);_(@_)");
				d.Add((short)43, "_(* #,##0.00_);_(* \\(#,##0.00\\);_(* \"-\"??_);_(@_)");
				d.Add((short)44, "_(\"$\"* #,##0.00_);_(\"$\"* \\(#,##0.00\\);_(\"$\"* \"-\"??_);_(@_)");
				d.Add((short)45, "mm:ss");
				d.Add((short)46, "[h]:mm:ss");
				d.Add((short)47, "mm:ss.0");
				d.Add((short)48, "##0.0E+0");

				_fmtBuiltIns = d;
			}
			return d;
		}

		#endregion
		#endregion
	}
}
