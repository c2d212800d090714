using System;
using System.IO;
using System.Text;
using System.Drawing;
using System.Collections;
using System.Runtime.InteropServices;

namespace C1.ZenraFen
{
	#region internal helper classes to hold XLS formatting information.
	internal class XLFont
	{
		internal short	_dyHeight;	// Height of the font (1/20 point)
		internal short	_grbit;		// 0x01 - font is bold, 0x02 - font is italic, 0x04 - underline, 0x08 - strikeout
		internal short	_icv;		// Color
		internal short	_bls;		// Bold weight (100..1000)
		internal short	_sss;		// Subscript/superscript
		internal byte	_uls;		// Underline style
		internal byte	_bFamily;	// ignored by Excel
		internal byte	_bCharSet;	// font character set
		internal byte	_bReserved;	// reserved
		internal string _name;		// font name
		internal Font	_font;		// GDI font we create

		// initialize from file
		internal XLFont(BiffReader br)
		{
			_dyHeight		= br.ReadInt16();
			_grbit			= br.ReadInt16();
			_icv			= br.ReadInt16();
			_bls			= br.ReadInt16();
			_sss			= br.ReadInt16();
			_uls			= br.ReadByte();
			_bFamily		= br.ReadByte();
			_bCharSet		= br.ReadByte();
			_bReserved		= br.ReadByte();
			_name			= br.ReadString(true);

			FontStyle fstyle = FontStyle.Regular;
			if ((_grbit & 1) != 0) fstyle |= FontStyle.Bold;
			if ((_grbit & 2) != 0) fstyle |= FontStyle.Italic;
			if ((_grbit & 4) != 0) fstyle |= FontStyle.Underline;
			if ((_grbit & 8) != 0) fstyle |= FontStyle.Strikeout;
			if (_bls >= 700) fstyle |= FontStyle.Bold;
			if (_uls != 0) fstyle |= FontStyle.Underline;

			float fsize = _dyHeight / 20.0f;

			// create font (or a suitable alternative)
			try { _font = new Font(_name, fsize, fstyle, GraphicsUnit.Point, _bCharSet); }
			catch
			{
				// try rempving bold style (some fonts like Wingdings are marked as bold)
				if ((fstyle & FontStyle.Bold) != 0)
					fstyle &= (~FontStyle.Bold);
				else
					fstyle |= (FontStyle.Bold);
				_font = new Font(_name, fsize, fstyle, GraphicsUnit.Point, _bCharSet);
			}
		}

		// initialize from Font
		internal XLFont(Font font, Color color)
		{
			_font = font;
			_icv  = XLStyle.IndexFromColor(color);
		}
		// save to file
		internal void Save(BiffWriter bw)
		{
			// prepare
			_dyHeight = (short)(_font.Size * 20.0f);
			int grbit = 0;
			if (_font.Bold)			grbit |= (1 << 0);
			if (_font.Italic)		grbit |= (1 << 1);
			if (_font.Underline)	grbit |= (1 << 2);
			if (_font.Strikeout)	grbit |= (1 << 3);
			_grbit		= (short)grbit;
			_bls			= (short)(_font.Bold ? 700 : 400);
			_uls			= (byte)(_font.Underline ? 1 : 0);
			_bFamily		= 0;
			_bCharSet		= _font.GdiCharSet;
			_name			= _font.Name;

			// open record
			bw.Open(BiffCode.FONT);

			// save record
			bw.Write(_dyHeight);
			bw.Write(_grbit);
			bw.Write(_icv);
			bw.Write(_bls);
			bw.Write(_sss);
			bw.Write(_uls);
			bw.Write(_bFamily);
			bw.Write(_bCharSet);
			bw.Write(_bReserved);
			bw.WriteShortString(_name);

			// done
			bw.Close();
		}

		// return color/font
		internal Font		Font		{ get { return _font; } }		
		internal int		ColorIndex	{ get { return _icv; } }
	}
	internal class XLHyperlink
	{
		internal int		_rowFirst;	// index of top row
		internal int		_colFirst;	// index of left column
		internal int		_rowLast;	// index of bottom row
		internal int		_colLast;	// index of right column
		internal string		_link;		// actual link

		// constructor from row,col,link
		internal XLHyperlink(int row, int col, string link)
		{
			_rowFirst = _rowLast = row;
			_colFirst = _colLast = col;
			_link = link;
		}

		// constructors from binary data
		internal XLHyperlink(BiffReader br)
		{
			Load(br);
		}
		// load/save
		internal void Load(BiffReader br)
		{
			// define the area this hyperlink applies to
			_rowFirst = br.ReadUInt16();
			_rowLast	= br.ReadUInt16();
			_colFirst = br.ReadUInt16();
			_colLast	= br.ReadUInt16();

			// get a bunch of flags
			byte[] guid = br.ReadBytes(16);
			int version = br.ReadInt32();
			int options = br.ReadInt32();
			
			// get optional target frame property
			if (HasTargetFrame(options))
			{
				int cch = br.ReadInt32();
				string targetFrame = ReadText(br, cch, true);
			}

			// get optional description
			if (HasDescription(options))
			{
				int cch = br.ReadInt32();
				string description = ReadText(br, cch, true);
			}

			// get actual link
			if (IsLink(options))
			{
				byte[] monikerGuid = br.ReadBytes(16);

				// file link or UNC path ...
				if (monikerGuid[0] == 0x03)
				{
					br.ReadInt16();
					int cbAnsi = br.ReadInt32();
					for (int i = 0; i < cbAnsi; i++)
						br.ReadByte();
					br.ReadBytes(24);
					int l3 = br.ReadInt32();
					int cbUnicode = br.ReadInt32();
					br.ReadInt16();
					_link = ReadText(br, cbUnicode / 2, false);
				}
				else
				{
					// other type of link...
					int cch = br.ReadInt32();
					_link = ReadText(br, cch / 2, true);
				}
			}

			// get UNC path
			else if (IsUncPath(options))
			{
				int cch = br.ReadInt32();
				_link = ReadText(br, cch, true);
			}

			// get text mark ;-)
			if (HasTextMark(options))
			{
				int cch = br.ReadInt32();
				string txtmrk = ReadText(br, cch, true);
				_link = _link + "#" + txtmrk;
			}
		}
		internal void Save(BiffWriter bw)
		{
			// define the area this hyperlink applies to
			bw.Write((ushort)_rowFirst);
			bw.Write((ushort)_rowLast);
			bw.Write((ushort)_colFirst);
			bw.Write((ushort)_colLast);

			//Hyperlink Object: This GUID always has the value 79EAC9D0-BAF9-11CE-8C82-00AA004BA90B, which is the GUID for a hyper link object.
			byte[] bytes = new byte[]{0xD0, 0xC9, 0xEA, 0x79, 0xF9, 0xBA, 0xCE, 0x11, 0x8C, 0x82, 0x00, 0xAA, 0x00, 0x4B, 0xA9, 0x0B};
			bw.Write(bytes); 
			
			//Version: This value is always 2.
			bw.Write((int)2);

			// get a bunch of flags
			int options = GetOptions();
			bw.Write(options);

			// write optional target frame property
			if (HasTargetFrame(options)) //Target Frame
			{
				bw.Write(_link.Length + 1);
				WriteText(bw, _link, true);
			}
			
			//write actual link
			if (IsLink(options))
			{
				if (IsFileLink())
				{	
					// Moniker identifier: the GUID of the file moniker, 00000303-0000-0000-C000-000000000046
					bytes = new byte[]{0x03, 0x03, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0xC0, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x46};
					bw.Write(bytes);

					//Further data: The further data depends on the contents of the URL moniker. This is the kind of moniker used for a file link, so the rest of the data depends on the file path.

					// Paremeter3
					string fileLink = _link.Replace('/', '\\');
					int nUp = 0;
					string parameter3 = fileLink;
					while (parameter3.StartsWith("..\\"))
					{
						parameter3 = parameter3.Substring(3);
						nUp++;
					}
					bw.Write((short)nUp);	//1 provides the number of directory levels to go up.

					// Parameter 4
					byte[] ansiPath = System.Text.Encoding.Default.GetBytes(parameter3);
					bw.Write(ansiPath.Length + 1);	// pathlength
					bw.Write(ansiPath);	// ANSIPath				
					bw.Write((byte)0);		// terminating zero byte of ANSIPath
					
					// Magic
					bytes = new byte[]{0xFF, 0xFF, 0xAD, 0xDE};
					bw.Write(bytes);
				
					// Unused
					for (int i = 0; i < 20; i++)
						bw.Write((byte)0);

					// Count of characters
					bw.Write(6 + 2 * fileLink.Length);	

					// Length of full path in bytes
					bw.Write(2 * fileLink.Length);

					// Unicode string
					bw.Write((short)3);
					WriteText(bw, fileLink, false);
				}
				else
				{
					// 8.38.2 Moniker stream for any other address kind
					// StdHlinkMoniker Identifier: This GUID is different from the ones listed in the introduction to this section, as it identifies the type of the moniker, while the ones in the introduction said how the moniker was to be used. It always has the value 79EAC9E0-BAF9-11CE-8C82-00AA004BA90B
					bytes = new byte[]{0xE0, 0xC9, 0xEA, 0x79, 0xF9, 0xBA, 0xCE, 0x11, 0x8C, 0x82, 0x00, 0xAA, 0x00, 0x4B, 0xA9, 0x0B};
					bw.Write(bytes); 


					if (IsDiskLink())
						_link = _link.Replace('/', '\\');

					// Length of address string
					bw.Write(2 * (_link.Length + 1));
				
					// address string
					WriteText(bw, _link, true);
				}
			}
			//write unc path
			else if (IsUncPath(options))
			{
				bw.Write(_link.Length + 1);
				WriteText(bw, _link, true);
			}


			// write text mark
			if (HasTextMark(options))
			{
				string txtmrk = _link.Substring(1);
				bw.Write(txtmrk.Length + 1);
				WriteText(bw, txtmrk, true);
			}
		}
		// some helpers
		string ReadText(BiffReader br, int count, bool zeroTerminated)
		{
			if (count < 0)
				throw new ArgumentException(C1.Util.Localization.C1Localizer.GetString("Invalid hyperlink text length."));
			StringBuilder sb = new StringBuilder();
			for (int i = 0; i < count; i++)
				sb.Append((char)br.ReadUInt16());
			if (zeroTerminated && sb.Length > 0)
				sb.Length--;
			return sb.ToString();
		}
		void WriteText(BiffWriter bw, string text, bool zeroTerminated)
		{
			char[] cc = text.ToCharArray();
			for (int i = 0; i < cc.Length; i++)
				bw.Write((ushort)cc[i]);
			if (zeroTerminated)
				bw.Write((ushort)0);
		}

		// flag check	
		bool HasTextMark(int options)		{ return (options & 0x0008) == 0x0008; }
		bool HasTargetFrame(int options)	{ return (options & 0x0080) == 0x0080; }
		bool HasDescription(int options)	{ return (options & 0x0014) == 0x0014; }
		bool IsLink(int options)			{ return (options & 0x0001) == 0x0001; }
		bool IsUncPath(int options)			{ return  (options & 0x0100) == 0x0100; }
		bool IsAbsolute(int options)		{ return (options & 0x0002) == 0x0002; }
		bool IsRelative(int options)		{ return !IsAbsolute(options); }
		bool IsDiskLink()
		{ 
			if (_link != null && _link.Length > 3)
			{
				string test = _link.Substring(1,2);
				if (Char.IsLetter(_link[0]))
				{
					if (test.Equals(@":\") || test.Equals(@":/"))
						return true;
				}
			}
			return false;
		}
		bool IsUrlLink()
		{ 
			if (_link != null && _link.Length > 0)
			{
				string link = _link.ToLower();
				if (link.StartsWith("http:") || link.StartsWith("https:") || link.StartsWith("mailto:") || link.StartsWith("ftp:") || link.StartsWith("file:"))
					return true;
				if (link.EndsWith("/") || link.EndsWith(".htm") || link.EndsWith(".html") || link.EndsWith(".asp")|| link.EndsWith(".aspx"))
					return true;
			}
			return false;
		}
		bool IsFileLink()
		{
			if (IsUrlLink())
				return false;
			if (IsDiskLink())
				return false;
			return true;
		}
		int GetOptions()
		{ 
			int options = 0;
			if (_link != null && _link.Length > 0)
			{	
				if (_link.StartsWith("#"))
					options |= 0x0008;
				else
				{
					options |= 0x0001;
					if (!IsFileLink())
						options |= 0x0002;
				}
			}
			return options;
		}
	}
	#endregion

	#region internal helper classes to hold Ole Compound Document
	//
	// Wrapper to read/write from/to OLE storage object (.xls file)
	//
	internal partial class C1OleStorage : IDisposable
	{
		// Special value for STGM
		internal const int STGM_DIRECT				= 0x00000000;
		internal const int STGM_TRANSACTED			= 0x00010000;
		internal const int STGM_SIMPLE				= 0x08000000;

		// Access mode flags for STGM
		internal const int STGM_READ				= 0x00000000;
		internal const int STGM_WRITE				= 0x00000001;
		internal const int STGM_READWRITE			= 0x00000002;

		// Share mode flags for STGM
		internal const int STGM_SHARE_DENY_NONE		= 0x00000040;
		internal const int STGM_SHARE_DENY_READ		= 0x00000030;
		internal const int STGM_SHARE_DENY_WRITE	= 0x00000020;
		internal const int STGM_SHARE_EXCLUSIVE		= 0x00000010;

		// Win9x special values
		internal const int STGM_PRIORITY			= 0x00040000;
		internal const int STGM_DELETEONRELEASE		= 0x04000000;

		// File creation mode flags for STGM (Subset allowed for IStorage->OpenStream)
		internal const int STGM_CREATE				= 0x00001000;
		internal const int STGM_CONVERT				= 0x00020000;
		internal const int STGM_FAILIFTHERE			= 0x00000000;
		internal const int STGM_NOSNAPSHOT			= 0x00200000;

		// UCOMIStorage object.
		private UCOMIStorage _stg = null;

		// Singleton, use only Create and Open
		private C1OleStorage(UCOMIStorage stg)
		{
			_stg = stg;
		}

		// Opens OLE compound document and returns C1OleCompundDocument object.
		// It throws ArgumentException when a file specified not exists.
		internal static C1OleStorage Open(string fileName)
		{
			UCOMIStorage stg = null;
			int mode = STGM_SHARE_DENY_WRITE;
			int ret = StgOpenStorage(fileName, IntPtr.Zero, mode, IntPtr.Zero, 0, out stg);
			if (ret != 0 || stg == null)
			{
				throw new ArgumentException(C1.Util.Localization.C1Localizer.GetString("Failed to open storage file."));
			}
			return new C1OleStorage(stg);
		}

		// Creates new OLE compound document and return C1OleCompoundDocument object.
		// It throws ArgumentEXception when a file cannot be created.
		internal static C1OleStorage Create(string fileName)
		{
			UCOMIStorage stg = null;
			int mode = STGM_CREATE | STGM_READWRITE | STGM_SHARE_EXCLUSIVE;
			int ret = StgCreateDocfile(fileName, mode, 0, out stg);
			if (ret != 0 || stg == null)
			{
				throw new ArgumentException(C1.Util.Localization.C1Localizer.GetString("Failed to create storage file."));
			}
			return new C1OleStorage(stg);
		}
			
		// IDisposable implementation
		public void Dispose()
		{
			// to clear locks on the stream we need to "accept changes"
			try { _stg.Commit(0); }
			catch (Exception) { /* ingore */ }

			// handle still unclosed streams
			_stg = null;
			GC.Collect();
			long totalMemory = GC.GetTotalMemory(true);
			for (int i = 0; i < 10; i++)
			{
				// compare against previous result and return when it's unchanged.
				long previousTotalMemory = totalMemory;
				totalMemory = GC.GetTotalMemory(true);
				if (totalMemory == previousTotalMemory)
					return;
			}
		}

		// Creates new OLE compund document stream. When stream with the same name
		// already exists, the stream is replaced.
		// It throws ArgumentException when unable to create stream.
		internal C1OleStream CreateStream(string streamName)
		{
			UCOMIStream stream = null;
			int mode = STGM_CREATE | STGM_READWRITE | STGM_SHARE_EXCLUSIVE;
			int res = _stg.CreateStream(streamName, mode, 0, 0, out stream);
			if (res != 0 || stream == null)
			{
				throw new ArgumentException(C1.Util.Localization.C1Localizer.GetString("Failed to create stream."));
			}
			return new C1OleStream(stream);
		}

		// Opens OLE compound document stream for read-write.
		// It throws ArgumentException when a spedified stream doesn't exist.
		internal C1OleStream OpenStream(string streamName)
		{
			UCOMIStream stream;
			int res = _stg.OpenStream("Workbook", IntPtr.Zero, STGM_SHARE_EXCLUSIVE, 0, out stream);
			if (res != 0 || stream == null)
			{
				throw new ArgumentException(C1.Util.Localization.C1Localizer.GetString("Failed to create stream."));
			}
			return new C1OleStream(stream);
		}
	}

	// For hacking out OLE compound stream.
	internal class C1OleStream : System.IO.Stream, IDisposable
	{
		// seeking from the beginning of the stream
		private const int STREAM_SEEK_SET = 0x00000000;
		// retrieving current position
		private const int STREAM_SEEK_CUR = 0x00000001;
		// going to last position in an OLE stream when it's opened in read-write mode
		private const int STREAM_SEEK_END = 0x00000002;

		// UCOMIStream object.
		private UCOMIStream _stream;

		// always synchronized by "Read" and "Write" below
		private long	_position;

		internal C1OleStream(UCOMIStream stream)
		{
			_stream = stream;
		}

		// IDisposable implementation
		public new void Dispose()
		{
			_stream = null;

			// handle still unclosed streams
			GC.Collect();
		}

		// Partially implementing abstract methods
		public override bool CanRead
		{
			get { return true; }
		}
		public override bool CanWrite
		{
			get { return true; }
		}
		public override bool CanSeek
		{
			get	{ return true; }
		}
		public override void Flush()
		{
			// no point in implementing this for an ole stream
		}
		public override long Length
		{
			get { return -1; }
		}
		// THIS ONE IS USED HERE
		public override long Position
		{
			set
			{
				_position = value;
				_stream.Seek(_position, STREAM_SEEK_SET, IntPtr.Zero);
			}
			get { return _position; }
		}
		// THIS ONE TOO
		public override int Read(byte[] buf, int offset, int count)
		{
			if (offset == 0)
			{
				Read(buf, count);
				return count;
			}
			else
			{
				// need to move up in the buffer...
				byte [] b = new byte[count];
				Read(b, count);
				for (int i = 0; i < count; ++i)
					buf[i + offset] = b[i];
				return count;
			}
		}
		// THIS ONE WELL...
		public override void Write(byte[] buf, int offset, int count)
		{
			if (offset == 0)
			{
				Write(buf, count);
			}
			else
			{
				// need to move down in the buffer...
				byte[] b = new byte[count];
				for (int i = 0; i < count; ++i)
					b[i] = buf[i + offset];
				Write(b, count);
			}
		}
		// mandatory
		public override long Seek(long offset, System.IO.SeekOrigin origin)
		{
			switch (origin)
			{
				case System.IO.SeekOrigin.Begin:
					Position = offset;
					break;
				case System.IO.SeekOrigin.Current:
					Position += offset;
					break;
				case System.IO.SeekOrigin.End:
					// we don't need that, and it can't be done with an OLE stream...
					throw new NotSupportedException(C1.Util.Localization.C1Localizer.GetString("Can't seek to end of stream."));
			}
			return Position;
		}
		// mandatory
		public override void SetLength(long value)
		{
			// we don't need that, and it can't be done with an OLE stream...
			throw new NotSupportedException(C1.Util.Localization.C1Localizer.GetString("Can't set stream length."));
		}
		// this this this
		internal void Read(byte[] buf, int count)
		{
			_stream.Read(buf, count, IntPtr.Zero);
			_position += count;
		}
		// this one too
		internal void Write(byte[] buf, int count)
		{
			_stream.Write(buf, count, IntPtr.Zero);
			_position += count;
		}
	}

	#endregion

	#region xls row/col/sheet/book collections
	/// <summary>
	/// A collection of XLRow objects.
	/// </summary>
    public class XLRowCollection : ICollection
	{
		private XLSheet _sheet;
		private ArrayList _list;

		// ctor
		internal XLRowCollection(XLSheet sheet)
		{
			_sheet = sheet;
			_list = new ArrayList();
		}

		/// <summary>
		/// Gets the number of objects in the collection.
		/// </summary>
		int ICollection.Count { get { return _list.Count; } }
		bool ICollection.IsSynchronized { get { return _list.IsSynchronized; } }
		object ICollection.SyncRoot { get { return _list.SyncRoot; } }
		void ICollection.CopyTo(Array array, int index) { _list.CopyTo(array, index); }
		IEnumerator System.Collections.IEnumerable.GetEnumerator() { return _list.GetEnumerator(); }

		/// <summary>
		/// Gets the number of rows in the collection.
		/// </summary>
		public int Count { get { return _list.Count; } }
		/// <summary>
		/// Gets a reference to the Xls book that owns this collection.
		/// </summary>
		public C1XLBook Book { get { return _sheet.Book; } }
		/// <summary>
		/// Gets a reference to the Xls sheet that this collection belongs to.
		/// </summary>
		public XLSheet Sheet { get { return _sheet; } }

		/// <summary>
		/// Clears the collection.
		/// </summary>
		public void Clear() { _list.Clear(); }
		/// <summary>
		/// Adds a new row to the collection.
		/// </summary>
		public XLRow Add() { return Insert(Count); }
		/// <summary>
		/// Adds an existing row to the collection.
		/// </summary>
		/// <param name="row">Row to add to collection.</param>
		public XLRow Add(XLRow row) { return Insert(Count, row); }
		/// <summary>
		/// Inserts a new row in the collection.
		/// </summary>
		/// <param name="index">Index in the collection where the new row will be added.</param>
		public XLRow Insert(int index) { return Insert(index, new XLRow()); }
		/// <summary>
		/// Determines whether this collection contains a given row.
		/// </summary>
		/// <param name="row">Row to look for.</param>
		public bool Contains(XLRow row) { return _list.Contains(row); }
		/// <summary>
		/// Gets the index of a given row.
		/// </summary>
		/// <param name="row">Row to look for.</param>
		public int IndexOf(XLRow row) { return _list.IndexOf(row); }
		/// <summary>
		/// Deletes the row at a given index.
		/// The row that was removed, or null if no such row exists.
		/// </summary>
		/// <param name="index">Index of the row to remove.</param>
		public XLRow RemoveAt(int index) { return Remove(this[index]); }
		/// <summary>
		/// Inserts an existing row in the collection.
		/// </summary>
		/// <param name="row">Row to insert in the collection.</param>
		/// <param name="index">Index in the collection where the row will be inserted.</param>
		public XLRow Insert(int index, XLRow row)
		{
			// check
			if (Count >= 0x10000)
				throw new ArgumentException(C1.Util.Localization.C1Localizer.GetString("Maximum number of rows exceeded (65536)."));

			// initialize
			row._sheet = _sheet;
			_list.Insert(index, row);

			// done
			return row;
		}
		/// <summary>
		/// Deletes a given row from the collection.
		///	The row that was removed, or null if the row doesn't exist.
		/// </summary>
		/// <param name="row">Row to be removed.</param>
		public XLRow Remove(XLRow row)
		{
			_list.Remove(row);
			return row;
		}
		/// <summary>
		/// Gets a reference to the row at a given index.
		/// If the row doesn't exist, it is created and added to the collection.
		/// </summary>
		/// <param name="index">Index of the row being retrieved.</param>
		public XLRow this[int index]
		{
			get
			{
				while (Count <= index) Add();
				return _list[index] as XLRow;
			}
		}

		// load/save
		internal void Load(BiffReader br)
		{
			// read data
			int rw = br.ReadUInt16(); //rowNumber							
			br.ReadUInt16();	//_colMic	
			br.ReadUInt16();	//_colMac	
			int miyRw = br.ReadUInt16();	//_rowHeight	
			br.ReadUInt16();	//_reserved1	
			br.ReadUInt16();	//_initial	
			int grbit = br.ReadUInt16();
			int ixfe = br.ReadIXFE();

			// apply
			XLRow row = _sheet.Rows[rw];
			if ((miyRw & 0x8000) == 0 && miyRw != _sheet.DefaultRowHeight)
				row.Height = miyRw; // set height in twips
			if ((grbit & 0x20) != 0)
				row.Visible = false;
			if ((grbit & 0x80) != 0 && ixfe > 0 && ixfe < _sheet.Book._styles.Count)
				row.Style = _sheet.Book._styles[ixfe] as XLStyle;
		}
		internal void Save(BiffWriter bw)
		{
			// save row info
			for (int i = 0; i < Count; i++)
			{
				XLRow row = _sheet.Rows[i];

				// prepare data
				int colMac = _sheet.Columns.Count; // _colMac
				int miyRw			= 0x80FF; //height

				int grbit = 256;  //fGhostDirty + fUnsynced
				// height	
				if(row.Height >= 0)
				{
					miyRw = row.Height;
					grbit = 64; // fCusHeight(i.e. user, not automatically)
				}

				// visibility
				if(row.Visible == false)
					grbit |= 0x20; // fZeroHeight
				
				// write it
				bw.Open(BiffCode.ROWINFO);
				bw.Write((ushort)i);//rowNumber							
				bw.Write((ushort)0);//_colMic	
				bw.Write((ushort)colMac);//_colMac	
				bw.Write((ushort)miyRw);//_rowHeight	
				bw.Write((ushort)0);//_reserved1	
				bw.Write((ushort)0);//_initial	
				bw.Write((ushort)grbit);
				bw.Write((ushort)row._ixfe);
				bw.Close();
			}
		}

	}
	/// <summary>
	/// A collection of XLColumn objects.
	/// </summary>
    public class XLColumnCollection : ICollection
	{
		private XLSheet _sheet;
		private ArrayList _list;

		// ctor
		internal XLColumnCollection(XLSheet sheet)
		{
			_sheet = sheet;
			_list = new ArrayList();
		}

		/// <summary>
		/// Gets the number of objects in the collection.
		/// </summary>
		int ICollection.Count { get { return _list.Count; } }
		bool ICollection.IsSynchronized { get { return _list.IsSynchronized; } }
		object ICollection.SyncRoot { get { return _list.SyncRoot; } }
		void ICollection.CopyTo(Array array, int index) { _list.CopyTo(array, index); }
		IEnumerator System.Collections.IEnumerable.GetEnumerator() { return _list.GetEnumerator(); }

		/// <summary>
		/// Gets the number of columns in the collection.
		/// </summary>
		public int Count { get { return _list.Count; } }
		/// <summary>
		/// Gets a reference to the Xls book that owns this collection.
		/// </summary>
		public C1XLBook Book { get { return _sheet.Book; } }
		/// <summary>
		/// Gets a reference to the Xls sheet that this collection belongs to.
		/// </summary>
		public XLSheet Sheet { get { return _sheet; } }
		/// <summary>
		/// Adds a new column to the collection.
		/// </summary>
		public XLColumn Add() { return Insert(Count); }
		/// <summary>
		/// Adds an existing column to the collection.
		/// </summary>
		/// <param name="col">Column to add to collection.</param>
		public XLColumn Add(XLColumn col) { return Insert(Count, col); }
		/// <summary>
		/// Inserts a new column in the collection.
		/// </summary>
		/// <param name="index">Index in the collection where the new column will be added.</param>
		public XLColumn Insert(int index) { return Insert(index, new XLColumn()); }
		/// <summary>
		/// Determines whether this collection contains a given column.
		/// </summary>
		/// <param name="col">Column to look for.</param>
		public bool Contains(XLColumn col) { return _list.Contains(col); }
		/// <summary>
		/// Gets the index of a given column.
		/// </summary>
		/// <param name="col">Column to look for.</param>
		public int IndexOf(XLColumn col) { return _list.IndexOf(col); }
		/// <summary>
		/// Deletes the column at a given index.
		/// The column that was removed, or null if no such column exists.
		/// </summary>
		/// <param name="index">Index of the column to remove.</param>
		public XLColumn RemoveAt(int index) { return Remove(this[index]); }
		/// <summary>
		/// Inserts an existing column in the collection.
		/// </summary>
		/// <param name="col">Column to insert in the collection.</param>
		/// <param name="index">Index in the collection where the column will be inserted.</param>
		public XLColumn Insert(int index, XLColumn col)
		{
			// check
			if (Count >= 0x100)
				throw new ArgumentException(C1.Util.Localization.C1Localizer.GetString("Maximum number of columns exceeded (256)."));
			// initialize
			foreach (XLRow r in _sheet.Rows)
			{
				ArrayList cells = r._cells;
				if (cells != null && index < cells.Count)
					cells.Insert(index, null);
			}
			col._sheet = _sheet;
			_list.Insert(index, col);

			// done
			return col;
		}
		/// <summary>
		/// Deletes a given column from the collection.
		///	The column that was removed, or null if the column doesn't exist.
		/// </summary>
		/// <param name="col">Column to be removed.</param>
		public XLColumn Remove(XLColumn col)
		{
			int index = IndexOf(col);
			foreach (XLRow r in _sheet.Rows)
			{
				ArrayList cells = r._cells;
				if (cells != null && index < cells.Count)
					cells.RemoveAt(index);
			}
			_list.Remove(col);
			return col;
		}
		/// <summary>
		/// Clears the collection.
		/// </summary>
		public void Clear() 
		{
			foreach (XLRow r in _sheet.Rows) r._cells = null;
			_list.Clear();
		}
		/// <summary>
		/// Gets a reference to the column at a given index.
		/// If the column doesn't exist, it is created and added to the collection.
		/// </summary>
		/// <param name="index">Index of the column being retrieved.</param>
		public XLColumn this[int index]
		{
			get
			{
				while (Count <= index) Add();
				return _list[index] as XLColumn;
			}
		}

		// load/save
		internal void Load(BiffReader br)
		{
			// read from file
			int coldFirst = br.ReadUInt16();
			int coldLast = br.ReadUInt16();
			int dx = br.ReadUInt16();
			int ixfe = br.ReadIXFE();
			int flags = br.ReadUInt16();
			br.ReadUInt16();

			// ignore ranges beyond the last column
			if (coldLast > 0xff)
				return;

			// get this once:
			XLStyle style = _sheet.Book._styles[ixfe] as XLStyle;

			// set width/col.style and for all columns (like excel)
			for (int index = coldFirst; index <= coldLast; index++)
			{
				XLColumn c = _sheet.Columns[index];
				c._width = dx;
				c._hidden = (flags & 0x0001) != 0;
				c.Style = style;
			}
		}
		internal void Save(BiffWriter bw)
		{
			for (int i = 0; i < Count; i++)
			{
				XLColumn c = this[i];

				// don't save empty columns
				if (c._width >= 0 || c._hidden || c._ixfe != 0)
				{
					// set width
					int wch = c._width < 0 ? _sheet._defColWidth : c._width;

					// set options
					int grbit = (c._hidden ? 0x3 : 0);

					// save record
					bw.Open(BiffCode.COLINFO);
					bw.Write((ushort)i);//index of first col in range
					bw.Write((ushort)i);//index of last col in range
					bw.Write((ushort)wch);//width of col in 1/256th char units
					bw.Write((ushort)c._ixfe);//index in XF
					bw.Write((ushort)grbit);//options
					bw.Write((ushort)0);//reserved
					bw.Close();
				}
			}
		}
	}
	/// <summary>
	/// Represents a row or named range in an XLS book.
	/// </summary>
    public class XLRow
    {
		internal XLStyle			_style;		// row default style
		internal ArrayList			_cells;		// [ColumnIndex] -> Object

		internal XLSheet			_sheet = null;	// owned
		internal int				_height = -1;
		internal bool				_hidden = false;
		internal int				_ixfe = 0;

		/// <summary>
		/// Initializes a new instance of the XLRow class.
		/// </summary>
		public XLRow()
		{
		}

		/// <summary>
		/// Returns a value that indicates whether the row is visible.
		/// </summary>
        public bool Visible
		{
			get { return !_hidden; }
			set	{ _hidden = !value;	}
		}
		/// <summary>
		/// Gets or sets the height of this row in twips.
		/// </summary>
        public int Height
		{
			get { return _height < 0 ? -1 : _height; }
			set { _height = value < 0 ? -1 : value; }
		}
		/// <summary>
		/// Gets or sets the default cell style for this row.
		/// </summary>
		public XLStyle Style
		{
			get { return _style; }
			set { _style = value; }
		}
		/// <summary>
		/// Gets a reference to the sheet that contains this row.
		/// </summary>
		public XLSheet Sheet
		{
			get { return _sheet; }
		}
		/// <summary>
		/// Gets a reference to the book that contains this row.
		/// </summary>
		public C1XLBook Book
		{
			get { return _sheet == null ? null : _sheet.Book; }
		}
	}
	/// <summary>
	/// Represents a column or named range in an XLS book.
	/// </summary>
    public class XLColumn
    {
		internal XLStyle		_style;
		
		internal XLSheet		_sheet = null;	// owner
		internal int			_width = -1;
		internal bool			_hidden = false;
		internal int			_ixfe = 0;

		/// <summary>
		/// Initializes a new instance of the XLColumn class.
		/// </summary>
		public XLColumn()
		{
		}

		/// <summary>
		/// Returns a value that indicates whether the column is visible.
		/// </summary>
		public bool Visible
		{
			get { return !_hidden; }
			set	{ _hidden = !value;	}
		}
		/// <summary>
		/// Gets or sets the width of this column in characters.
		/// </summary>
		public int Width
		{
			get { return (_width < 0 || Book == null) ? -1 : (int)Math.Round(_width * Book.TwipsPerChar / 256.0f, 0); }
			set { _width = (value < 0 || Book == null) ? -1 : (int)Math.Round(value * 256.0f / Book.TwipsPerChar, 0); }
		}
		/// <summary>
		/// Gets or sets the default cell style for this column.
		/// </summary>
		public XLStyle Style
		{
			get { return _style; }
			set { _style = value; }
		}
		/// <summary>
		/// Gets a reference to the sheet that contains this column.
		/// </summary>
		public XLSheet Sheet
		{
			get { return _sheet; }
		}
		/// <summary>
		/// Gets a reference to the book that contains this column.
		/// </summary>
		public C1XLBook Book
		{
			get { return _sheet == null ? null : _sheet.Book; }
		}
	}
	/// <summary>
	/// Represents a collection of XLSheets.
	/// </summary>
    public class XLSheetCollection : ICollection
	{
		private C1XLBook _book;
		private ArrayList _list;
		private int _selectedIndex;

		// ctor
		internal XLSheetCollection(C1XLBook book)
		{
			_book = book;
			_list = new ArrayList();
			_selectedIndex = 0;
		}

		/// <summary>
		/// Gets the number of objects in the collection.
		/// </summary>
		int ICollection.Count { get { return _list.Count; } }
		bool ICollection.IsSynchronized { get { return _list.IsSynchronized; } }
		object ICollection.SyncRoot { get { return _list.SyncRoot; } }
		void ICollection.CopyTo(Array array, int index) { _list.CopyTo(array, index); }
		IEnumerator System.Collections.IEnumerable.GetEnumerator() { return _list.GetEnumerator(); }

		/// <summary>
		/// Gets a reference to the Xls book that owns this collection.
		/// </summary>
		public C1XLBook Book { get { return _book; } }
		/// <summary>
		/// Gets the number of sheets in the collection.
		/// </summary>
		public int Count { get { return _list.Count; } }
		/// <summary>
		/// Adds a new sheet to the collection.
		/// </summary>
		public XLSheet Add() { return Insert(Count); }
		/// <summary>
		/// Adds an existing sheet to the collection.
		/// </summary>
		/// <param name="sheet">XLSheet to add to the collection.</param>
		public XLSheet Add(XLSheet sheet) { return Insert(Count, sheet); }
		/// <summary>
		/// Inserts a new sheet in the collection.
		/// </summary>
		/// <param name="index">Index of the new sheet in this collection.</param>
		public XLSheet Insert(int index) { return Insert(index, new XLSheet(Book)); }
		/// <summary>
		/// Determines whether this collection contains a given sheet.
		/// </summary>
		/// <param name="sheet">Xls sheet to look for.</param>
		public bool Contains(XLSheet sheet) { return _list.Contains(sheet); }
		/// <summary>
		/// Determines whether this collection contains a sheet by a given name.
		/// </summary>
		/// <param name="sheetName">Sheet name to look for.</param>
		public bool Contains(string sheetName) { return IndexOf(sheetName) > -1; }
		/// <summary>
		/// Gets the index of a given sheet in this collection.
		/// </summary>
		/// <param name="sheet">XLSheet to look for.</param>
		public int IndexOf(XLSheet sheet) { return _list.IndexOf(sheet); }
		/// <summary>
		/// Deletes a given sheet from the collection.
		/// </summary>
		/// <param name="sheet">XLSheet to remove from the collection.</param>
		public void Remove(XLSheet sheet)
		{
			_list.Remove(sheet);
			UpdateSelectedIndex();
		}
		/// <summary>
		/// Deletes the sheet at a given index.
		/// </summary>
		/// <param name="index">Index of the sheet to remove.</param>
		public void RemoveAt(int index)
		{
			_list.RemoveAt(index);
			UpdateSelectedIndex();
		}
		/// <summary>
		/// Clears the collection.
		/// </summary>
		public void Clear()
		{
			_list.Clear();
			UpdateSelectedIndex();
		}
		/// <summary>
		/// Adds a new XLSheet to the collection.
		/// </summary>
		/// <param name="name">Name of the new sheet.</param>
		public XLSheet Add(string name)
		{
			XLSheet sheet = new XLSheet(_book);
			sheet.Name = name;
			return Add(sheet);
		}
		/// <summary>
		/// Deletes a sheet from the collection given its name.
		/// </summary>
		/// <param name="name">Name of the sheet to remove.</param>
		public void Remove(string name)
		{
			int index = IndexOf(name);
			if (index < 0)
				throw new IndexOutOfRangeException(String.Format("Sheet '{0}' not found.", name));
			RemoveAt(index);
			UpdateSelectedIndex();
		}
		/// <summary>
		/// Inserts an existing sheet in the collection.
		/// </summary>
		/// <param name="index">Index where the new sheet will be inserted.</param>
		/// <param name="sheet">XLSheet to insert.</param>
		public XLSheet Insert(int index, XLSheet sheet)
		{
			if (sheet.Book != Book)
				throw new ArgumentException(C1.Util.Localization.C1Localizer.GetString("Sheet does not belong to this book."));
			if (Contains(sheet))
				throw new ArgumentException(C1.Util.Localization.C1Localizer.GetString("Sheet is already in the book."));
			if (Contains(sheet.Name))
				throw new ArgumentException(C1.Util.Localization.C1Localizer.GetString("Sheet names must be unique."));
			_list.Insert(index, sheet);
			UpdateSelectedIndex();
			return sheet;
		}
		/// <summary>
		/// Gets the index of a sheet given its name.
		/// </summary>
		/// <param name="name">Name of the sheet to look for.</param>
		public int IndexOf(string name)
		{
			foreach (XLSheet sheet in _list)
			{
				if (String.Compare(sheet.Name, name, true) == 0)
					return _list.IndexOf(sheet);
			}
			return -1;
		}

		/// <summary>
		/// Gets or sets the zero-based index of the selected worksheet.
		/// </summary>
		public int SelectedIndex
		{
			get { return _selectedIndex; }
			set
			{
				_selectedIndex = value;
				UpdateSelectedIndex();
			}
		}
		void UpdateSelectedIndex()
		{
			if(_selectedIndex < 0 || _selectedIndex > Count - 1)
				_selectedIndex = 0;
		}
		/// <summary>
		/// Gets a sheet given its index.
		///	</summary>
		/// <param name="index">Index of the sheet to retrieve.</param>
		public XLSheet this[int index] { get { return _list[index] as XLSheet; } }
		/// <summary>
		/// Gets a sheet given its name.
		/// </summary>
		/// <param name="name">Name of the sheet to retrieve.</param>
		public XLSheet this[string name]
		{
			get
			{
				int index = IndexOf(name);
				if (index < 0)
					throw new IndexOutOfRangeException(String.Format("Sheet '{0}' not found.", name));
				return _list[index] as XLSheet;
			}
		}
	}
	#endregion
}
