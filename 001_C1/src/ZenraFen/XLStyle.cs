using C1.Util.Localization;
using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.Text.RegularExpressions;

namespace C1.ZenraFen
{

	/// <summary>
	/// Alignment flags for a <see cref="XLStyle"/> object.
	/// </summary>
	public enum XLAlignHorzEnum
	{
		/// <summary>An alignment value has not been specified.</summary>
		Undefined = -1,
		/// <summary>The alignment is inferred from the type of data in the cell.  Numbers
		/// are aligned right, texts is aligned left, and Boolean values are aligned center.</summary>
		General = 0,
		/// <summary>The text is aligned flush with the left edge of the cell.</summary>
		Left = 1,
		/// <summary>The text is aligned centered within the cell.</summary>
		Center = 2,
		/// <summary>The text is aligned flush with the right edge of the cell.</summary>
		Right = 3,
		/// <summary>The cell is filled by repeating the text it contains.</summary>
		Fill = 4,
		/// <summary>The text is justified horizontally.  This means that the text is
		/// aligned flush with the left and right edge of the cell.</summary>
		Justify = 5,
		/// <summary>The text is aligned centered within the selection, which is the range
		/// of cells that has been selected.</summary>
		Selection = 6
	}

	/// <summary>
	/// Vertical alignment value for <see cref="XLStyle"/> object.
	/// </summary>
	public enum XLAlignVertEnum
	{
		/// <summary>Undefined alignment.</summary>
		Undefined = -1,
		/// <summary>The text is aligned flush with the top edge of the cell.</summary>
		Top = 0,
		/// <summary>The text is aligned vertically centered between the top and bottom edges of the cell.</summary>
		Center = 1,
		/// <summary>The text is aligned flush with the bottom edge of the cell.</summary>
		Bottom = 2,
		/// <summary>The text is justified vertically.  This means that the text is lined up
		/// flush with the top and bottom edges of the cell.  If there is too much text to
		/// fit in the cell, then the extra space (in the middle of the cell) is filled
		/// with blank lines.</summary>
		Justify = 3
	}

	/// <summary>
	/// Border line styles for an <see cref="XLStyle"/> object.  These line
	/// styles mimic the ones used by Excel.
	/// </summary>
	public enum XLLineStyleEnum : byte
	{
		/// <summary>No border.</summary>
		None = 0,

		/// <summary>Thin border (1 pixel).</summary>
		Thin,

		/// <summary>Medium border.</summary>
		Medium,
		
		/// <summary>Dashed border.</summary>
		Dashed,

		/// <summary>Dotted border.</summary>
		Dotted,

		/// <summary>Thick border (2 pixels).</summary>
		Thick,

		/// <summary>Double-line border.</summary>
		Double,

		/// <summary>Hairline border.</summary>
		Hair,

		/// <summary>Medium dashed border.</summary>
		MediumDashed,

		/// <summary>Thin dash-dotted border.</summary>
		ThinDashDotted,

		/// <summary>Medium dash-dotted border.</summary>
		MediumDashDotted,

		/// <summary>Thin dash-dot-dotted border.</summary>
		ThinDashDotDotted,

		/// <summary>Medium dash-dot-dotted border.</summary>
		MediumDashDotDotted,

		/// <summary>Slanted medium dash-dotted border.</summary>
		SlantedMediumDashDotted
	}

	/// <summary>
	/// Diagonal flags that shows the directions to draw a diagonal line in <see cref="XLStyle"/> objects.
	/// </summary>
	[Flags()]
	public enum XLDiagonalFlags : byte
	{
		/// <summary>No diagonal in a XLDiagonalFlags.</summary>
		None = 0,

		/// <summary>Forward diagonal (left bottom to right top).</summary>
		Forward = 0x01,

		/// <summary>Backward diagnoal (left top to right bottom).</summary>
		Backward = 0x02
	}

	/// <summary>
	/// Provides a definition for a set of styles from a <see cref="C1XLBook"/>. Styles
	/// describe how each cell appears (background color, alignment, borders, etc.).
	/// </summary>
	/// <remarks>Each style is a combination of the supported attributes, which include:
	/// <list type="bullet">
	/// <item>Number format</item>
	/// <item>Font</item>
	/// <item>Horizontal and vertical alignment</item>
	/// <item>Property options (locked)</item>
	/// <item>Border (line style, line color, left, top, right, bottom, diagonal)</item>
	/// <item>Background color</item>
	/// </list></remarks>	
	public class XLStyle : ICloneable
	{
		/// <summary>
		/// Palette indexed by colour index, stored as 0xBBGGRR so the low byte is red. Entries 0 to
		/// 7 are never used for colour lookup because ColorFromIndex maps them to transparent, and
		/// IndexFromColor searches from 8.
		/// </summary>
		static int[] _palette = new int[]
		{
			0x000000,0xFFFFFF,0x0000FF,0x00FF00,0xFF0000,0x00FFFF,0xFF00FF,0xFFFF00,
			0x000000,0xFFFFFF,0x0000FF,0x00FF00,0xFF0000,0x00FFFF,0xFF00FF,0xFFFF00,
			0x000084,0x008600,0x840000,0x008684,0x840084,0x848600,0xC6C7C6,0x848684,
			0xFF9E9C,0x63289C,0xCEFFFF,0xFFFFCE,0x630063,0x8486FF,0xCE6100,0xFFCFCE,
			0x840000,0xFF00FF,0x00FFFF,0xFFFF00,0x840084,0x000084,0x848600,0xFF0000,
			0xFFCF00,0xFFFFCE,0xCEFFCE,0x9CFFFF,0xFFCF9C,0xCE9EFF,0xFF9ECE,0x9CCFFF,
			0xFF6131,0xCECF31,0x00CF9C,0x00CFFF,0x009EFF,0x0061FF,0x9C6163,0x949694,
			0x632800,0x639E31,0x002800,0x002831,0x00289C,0x63289C,0x9C2831,0x312831,
			0xFFFFFF,0xFFFFFF,0x000000,0xDEEDEF,0x000000,0xFFFFFF,0x99A8AC,0xC56A31,
			0x000000,0xC8D0D4,0x000000,0xFFFFFF,0x000000,0x000000,0xFFFFFF,0x000000   // NOTE: the default foreground color of 0x7FFF is not in the palette!
		};

		/// <summary>
		/// Index 65 is decoded to the system window colour, not read from the palette.
		/// </summary>
		const int CLR_WINDOW = 65;
		/// <summary>
		/// Index 0x7FFF is decoded to the system window-text colour. It lies past the end of the
		/// palette, so it must be caught before the range check.
		/// </summary>
		const int CLR_WINDOWTEXT = 32767;

		C1XLBook _book;
		Font _font;
		Color _foreColor;
		Color _backColor;
		string _format;
		XLAlignHorzEnum _alignHorz;
		XLAlignVertEnum _alignVert;
		bool _wrap;

		internal short	_ifnt;
		internal short	_ifmt;
		internal short	_flocked;
		internal byte	_alc;
		internal byte	_rot;
		internal byte	_indent;
		internal byte	_used;
		internal int	_icvLeft;
		internal int	_icvTop;
		internal short	_icvFore;

		#region Color methods

		/// <summary>
		/// Maps a stored colour index to a Color. System colours come first, then 0 to 7 give
		/// transparent, past-the-end indexes give black, and the rest come from the palette.
		/// </summary>
		internal static Color ColorFromIndex(int index)
		{
			// special cases
			if (index == CLR_WINDOW)
			{
				return SystemColors.Window;
			}
			if (index == CLR_WINDOWTEXT)
			{
				return SystemColors.WindowText;
			}

			// transparent
			if (index < 8)
			{
				return Color.Transparent;
			}

			// get from palette
			if (index > _palette.Length - 1)
			{
				return Color.Black;
			}
			int rgb = _palette[index];
			// The palette holds blue in the high byte, so 0x0000FF decodes to red 255, green 0,
			// blue 0.
			return Color.FromArgb(rgb & 0xFF, (rgb & 0xFF00) >> 8, (rgb & 0xFF0000) >> 16);
		}

		/// <summary>
		/// Maps a Color to the nearest palette index by squared RGB distance, ignoring alpha. A
		/// Color that is not the exact system-colour object matches by RGB like any other.
		/// </summary>
		internal static short IndexFromColor(Color color)
		{
			// special cases
			if (color == SystemColors.Window)
			{
				return CLR_WINDOW;
			}
			if (color == SystemColors.WindowText)
			{
				return CLR_WINDOWTEXT;
			}

			// find closest match using RGB distance
			int idx = 0;
			// The loop stops early on an exact match (distance 0), so the first of any duplicate
			// palette entries wins.
			int min = int.MaxValue;
			// The search starts at 8 because lower indexes decode as transparent and would never
			// be a usable match.
			for (int i = 8; i < _palette.Length && min > 0; i++)
			{
				Color clr = ColorFromIndex(i);
				int dist =
					Math.Abs(color.R - clr.R) * Math.Abs(color.R - clr.R) +
					Math.Abs(color.G - clr.G) * Math.Abs(color.G - clr.G) +
					Math.Abs(color.B - clr.B) * Math.Abs(color.B - clr.B);
				if (dist < min)
				{
					min = dist;
					idx = i;
				}
			}
			// The value is always between 8 and 79 here, so the cast to short cannot overflow.
			return (short)idx;
		}

		#endregion

		#region Ctor and initialization

		/// <summary>
		/// Initializes a new instance of the <see cref="XLStyle"/> class.  The <paramref name="book"/> defines
		/// the <see cref="XLStyle"/> classification.
		/// </summary>
		/// <param name="book">The <see cref="C1XLBook"/> that owns this style.</param>
		public XLStyle(C1XLBook book)
		{
			// validate parameters
			if (book == null)
			{
				// ArgumentException is raised, not ArgumentNullException, so callers catching the
				// latter will not see it.
				throw new ArgumentException(C1Localizer.GetString("Invalid paramter in XLStyle ctor ('book' must be non-null)."));
			}

			// initialize
			_book = book;

			// set default values
			Locked = true;
			// These setters clear the Background and Font attribute bits because transparent
			// counts as unspecified.
			BackColor = Color.Transparent;
			ForeColor = Color.Transparent;
		}

		/// <summary>
		/// Initializes a new instance of this class.  The <paramref name="book"/> defines
		/// the <see cref="XLStyle"/> classification.
		/// </summary>
		/// <param name="book">The <see cref="C1XLBook"/> that owns this style.</param>
		/// <param name="rc">The <see cref="BiffReader"/>to read from.</param>
		internal XLStyle(C1XLBook book, BiffReader rc)
		{			
			// Reads the XF fields in the same order and widths that Save writes them. Changing one
			// side without the other corrupts the round trip.
			_book = book;
			_ifnt = rc.ReadInt16();
			_ifmt = rc.ReadInt16();
			_flocked = rc.ReadInt16();
			_alc = rc.ReadByte();
			_rot = rc.ReadByte();
			_indent = rc.ReadByte();
			_used = rc.ReadByte();
			_icvLeft = rc.ReadInt32();
			_icvTop = rc.ReadInt32();
			_icvFore = rc.ReadInt16();

			// Derives the GDI-facing properties from the raw fields just read, and requires the
			// format and font tables to be loaded already.
			UpdateGDI();
		}
		/// <summary>
		/// Builds a style from raw indexes. Alignment defaults to bottom (vertical value 2 in bits
		/// 4 to 5), borders are empty and the fill word is 0x20C0.
		/// </summary>
		internal XLStyle(C1XLBook book, int ifnt, int ifmt, int flocked, int used)
		{
			_book = book;
			_ifnt = (short)ifnt;
			_ifmt = (short)ifmt;
			_flocked = (short)flocked;
			_alc = 0x20;
			_rot = 0;
			_indent = 0;
			_used = (byte)used;
			_icvLeft = 0;
			_icvTop = 0;
			_icvFore = 0x20C0;

			UpdateGDI();
		}
		internal bool IsBuiltIn
		{
			// Bit 2 of the locked/flags word marks a built-in (style) record.
			get { return (_flocked & 0x4) != 0; }
		}
		/// <summary>
		/// The attribute bits live in _used. Only the bits named by AttributeFlags (0x04 to 0x80)
		/// are meaningful; UpdateGDI clears the low two bits.
		/// </summary>
		internal void SetAttribute(AttributeFlags att, bool value)
		{
			if (value)
			{
				_used |= (byte)att;
			}
			else
			{
				_used &= (byte)~att;
			}
		}
		internal bool IsDefined(AttributeFlags att)
		{
			return (_used & (byte)att) != 0;
		}
		/// <summary>
		/// Field order and widths must match the reading constructor.
		/// </summary>
		internal void Save(BiffWriter bw)
		{
			bw.Open(BiffCode.XF);
			bw.Write(_ifnt);
			bw.Write(_ifmt);
			bw.Write(_flocked);
			bw.Write(_alc);
			bw.Write(_rot);
			bw.Write(_indent);
			bw.Write(_used);
			bw.Write(_icvLeft);
			bw.Write(_icvTop);
			bw.Write(_icvFore);
			bw.Close();
		}
		/// <summary>
		/// Rebuilds the GDI-facing properties (colours, format, alignment, wrap, font) from the raw
		/// record fields.
		/// </summary>
		private void UpdateGDI()
		{
			// colors
			_backColor = ColorFromIndex(_icvFore & 0x7F);

			// number format
			_format = _book._formats[_ifmt] as string;

			// horizontal alignment
			_alignHorz = (XLAlignHorzEnum)(_alc & 7);

			// vertical alignment
			_alignVert = (XLAlignVertEnum)((_alc & 48) >> 4);

			// word wrap
			_wrap = ((_alc & 0x08) != 0);

			// font and color
			XLFont f = _book._fonts[_ifnt] as XLFont;
			// An unknown font index keeps the previous font and text colour, which are null and
			// empty after construction.
			if (f != null)
			{
				_font = f.Font;
				_foreColor = ColorFromIndex(f.ColorIndex);
			}

			// built-ins don't use their attributes (no way!!)
			if (IsBuiltIn)
			{
				// For built-in records the attribute bits have inverted meaning, so they are
				// flipped to the same sense as ordinary records.
				_used = (byte)~_used;
			}

			// clear unused bits
			_used &= 0xFC;
		}
		/// <summary>
		/// Writes the GDI-facing properties back into the raw record fields before saving. The
		/// book's format and font tables may grow as a side effect.
		/// </summary>
		internal void UpdateBiff()
		{
			// always ok, not used
			SetAttribute(AttributeFlags.Protection, true);

			// build number format
			_ifmt = -1;
			string fmt = Format;
			// An empty format leaves the index at 0, the general format.
			if (fmt != null && fmt.Length > 0)
			{
				// assume builtin is used
				SetAttribute(AttributeFlags.Format, true);

				// if not, search for previously used ones or add
				short max = 0;
				// This relies on the table's key enumeration order. max ends as the last key
				// visited before a match, not necessarily the largest key, so a new index could
				// collide when keys are unordered.
				foreach (short nFmt in _book._formats.Keys)
				{
					max = nFmt;
					if ((string)_book._formats[nFmt] == fmt)
					{
						_ifmt = nFmt;
						break;
					}
				}

				if (_ifmt < 0)
				{
					// Custom formats get indexes of at least 164, which keeps them clear of the
					// built-in format numbers below that.
					_ifmt = (short)Math.Max(164, max + 1);
					_book._formats[_ifmt] = fmt;
				}
			}
			if (_ifmt < 0)
			{
				_ifmt = 0;
			}

			// build font
			_ifnt = -1;
			if (Font != null)
			{
				SetAttribute(AttributeFlags.Font, true);

				// The font table is keyed by both font and colour index, so the same font in two
				// text colours takes two entries.
				int icv = IndexFromColor(ForeColor);

				// search for previously used ones
				for (short i = 0; i < _book._fonts.Count; i++)
				{
					XLFont f = (XLFont)_book._fonts[i];
					// Every entry in the font table must be non-null with a non-null Font, or this
					// comparison throws.
					if (f.Font.Equals(Font) && f.ColorIndex == icv)
					{
						_ifnt = i;
						break;
					}
				}

				// if not found, add it
				if (_ifnt < 0)
				{
					XLFont f = new XLFont(Font, ForeColor);
					_book._fonts.Add(f);
					_ifnt = (short)(_book._fonts.Count - 1);
				}
			}
			if (_ifnt < 0)
			{
				_ifnt = 0;
			}

			// build OBJ alignment
			if (AlignHorz != XLAlignHorzEnum.Undefined || AlignVert != XLAlignVertEnum.Undefined)
			{
				SetAttribute(AttributeFlags.Align, true);
				_alc = 0;

				if (WordWrap)
				{
					_alc |= 0x08;
				}

				if (AlignHorz != XLAlignHorzEnum.Undefined)
				{
					// Only values 0 to 7 fit in bits 0 to 2. For example, Right (3) sets _alc to
					// 0x03 plus the vertical bits.
					_alc |= (byte)(AlignHorz & (XLAlignHorzEnum)7);
				}

				if (AlignVert != XLAlignVertEnum.Undefined)
				{
					_alc |= (byte)((int)AlignVert << 4 & 0x30);
				}
			}

			// 8384 equals 0x20C0, the same no-fill default used by the raw constructor. White is
			// treated like transparent and writes no fill.
			_icvFore = 8384;
			if (!IsTransparent(BackColor) && BackColor.ToArgb() != Color.White.ToArgb())
			{
				SetAttribute(AttributeFlags.Background, true);
				int icv = IndexFromColor(BackColor) & 0x7F;
				_icvFore = (short)(icv | 0x2000);
				// The new top value is built from the old _icvTop: bits 0 to 25 are kept and bit
				// 26 is forced on for a filled background.
				_icvTop = (_icvTop & 0x3FFFFFF) | 0x4000000;
			}
		}

		#endregion

		#region ICloneable Members

		/// <summary>Copies the style and returns an identical but separate instance.</summary>
		/// <returns>Cloned object.</returns>
		public object Clone()
		{
			// Raw indexes are copied first so that attributes not covered by properties, such as
			// lock and built-in bits, carry over.
			XLStyle style = new XLStyle(_book, _ifnt, _ifmt, _flocked, _used);

			style.AlignHorz = AlignHorz;
			style.AlignVert = AlignVert;
			style.BackColor = BackColor;
			style.Font = Font;
			style.ForeColor = ForeColor;
			style.Format = Format;
			style.Rotation = Rotation;
			style.WordWrap = WordWrap;
			style.BorderLeft = BorderLeft;
			style.BorderTop = BorderTop;
			style.BorderRight = BorderRight;
			style.BorderBottom = BorderBottom;
	
			// Border colours are copied only when they are non-transparent. A cleared colour
			// already reads as transparent in a fresh style, since indexes below 8 decode that
			// way.
			if (!IsTransparent(BorderColorLeft))
				style.BorderColorLeft = BorderColorLeft;
			if (!IsTransparent(BorderColorTop))
				style.BorderColorTop = BorderColorTop;
			if (!IsTransparent(BorderColorRight))
				style.BorderColorRight = BorderColorRight;
			if (!IsTransparent(BorderColorBottom))
				style.BorderColorBottom = BorderColorBottom;

			style.Diagonal = Diagonal;
			style.DiagonalStyle = DiagonalStyle;
			if (!IsTransparent(DiagonalColor))
				style.DiagonalColor = DiagonalColor;

			return style;
		}		
		
		#endregion

		#region Public interface

		/// <summary>Gets or sets a <see cref="Font"/> object used to draw the text in the cells that
		/// use the <see cref="XLStyle"/>object.</summary>
		/// <value>Font used to draw the text.</value>
		/// <remarks>If no font has been specified, the style will inherit the
		/// font from the style named <c>Normal</c>.</remarks>
		public Font Font
		{
			get { return _font; }
			set
			{
				_font = value;
				// A null font clears the Font attribute so that the Normal style's font applies.
				SetAttribute(AttributeFlags.Font, value != null);
			}
		}

		/// <summary>Gets or sets the color of the text in the cells that use the <see cref="XLStyle"/> object.</summary>
		/// <value>Color to draw the cell's text.</value>
		/// <remarks>If no font color has been specified, the
		/// style will inherit the color from the style named <c>Normal</c>.</remarks>
		public Color ForeColor
		{
			get { return _foreColor; }
			set
			{
				// Any colour with alpha 0 is normalised to Color.Transparent, so Equals compares
				// transparent colours as equal.
				if (IsTransparent(value))
				{
					value = Color.Transparent;
				}
				// ForeColor and Font share one attribute bit, so setting a transparent colour
				// clears Font even when a font is set.
				SetAttribute(AttributeFlags.Font, !IsTransparent(value));
				_foreColor = value;
			}
		}

		/// <summary>Gets or sets the color of the cell's background.</summary>
		/// <value>Color to paint the cell's background.</value>
		/// <remarks>If no background has been specified, the style will inherit
		/// the fill color from the style named <c>Normal</c>.</remarks>
		public Color BackColor
		{
			get { return _backColor; }
			set
			{
				if (IsTransparent(value))
				{
					value = Color.Transparent;
				}
				SetAttribute(AttributeFlags.Background, !IsTransparent(value));
				_backColor = value;
			}
		}

		/// <summary>Gets or sets the numeric format.</summary>
		/// <value>Numeric format to format the values in a cell that uses the <see cref="XLStyle"/> object.</value>
		/// <remarks>If no numeric format has been specified, the style will inherit the
		/// number format from the style named <c>Normal</c>.  If no parameter is specified
		/// then - by default - values will be formatted using the <see cref="object.ToString"/> method.</remarks>
		public string Format
		{
			// Never returns null. A missing format reads as an empty string.
			get { return _format == null ? string.Empty : _format; }
			set
			{
				_format = value;
				SetAttribute(AttributeFlags.Format, value != null && value.Length > 0);
			}
		}

		/// <summary>Gets or sets how the text will be horizontal aligned within a cell.</summary>
		/// <value>The <see cref="XLAlignHorzEnum"/> that indicates the horizontal alignment.</value>
		/// <remarks>If no horizontal alignment has been specified, the style will inherit
		/// the alignment from the style named <c>Normal</c>.</remarks>
		public XLAlignHorzEnum AlignHorz
		{
			get { return _alignHorz; }
			set
			{
				_alignHorz = value;
				SetAttribute(AttributeFlags.Align, value != XLAlignHorzEnum.Undefined);
			}
		}

		/// <summary>Gets or sets how the text will be vertical aligned within a cell.</summary>
		/// <value>The <see cref="XLAlignVertEnum"/> that indicates vertical alignment.</value>
		/// <remarks>If no vertical alignment has been specified, the style will inherit
		/// the alignment from the style named <c>Normal</c>.</remarks>
		public XLAlignVertEnum AlignVert
		{
			get { return _alignVert; }
			set
			{
				_alignVert = value;
				SetAttribute(AttributeFlags.Align, value != XLAlignVertEnum.Undefined);
			}
		}

		/// <summary>Gets or sets the choice of word wrapping that functions like wordwrap in a text editor.</summary>
		/// <value>True if the text is word-wrapping, otherwise false.</value>
		/// <remarks>When this property is set to true in a cell that uses the <see cref="XLStyle"/> object, the
		/// text in the cell is wrapped so that each line of text fits within the column width.</remarks>
		public bool WordWrap
		{
			get { return _wrap; }
			set
			{
				_wrap = value;
				// Wrap and rotation always mark the Align attribute, even when set to their
				// default values.
				SetAttribute(AttributeFlags.Align, true);
			}
		}

		/// <summary>Gets or sets how far the text should be rotated in a cell that uses the <see cref="XLStyle"/> object.</summary>
		/// <value>The text rotation in a cell. Contains values between 0 and 180.</value>
		/// <remarks>Setting this property to 255 stacks the text.</remarks>
		public int Rotation
		{
			get { return _rot; }
			set
			{
				// Values above 255 wrap when cast to a byte. For example, 256 stores 0.
				_rot = (byte)value;
				SetAttribute(AttributeFlags.Align, true);
			}
		}

		/// <summary>Gets or sets whether or not to lock the cell, and prevents the user from changing it in worksheet cells protected
		/// from editing.</summary>
		/// <value>True if the cell is locked, otherwise false.</value>
		/// <remarks>If no locking has been specified, the style will inherit this
		/// setting from the style named <c>Normal</c>.</remarks>
		public bool Locked
		{
			get { return (_flocked & 0x01) != 0; }
			set
			{
				// Only bit 0 is changed. The built-in flag in bit 2 and the other bits are left
				// intact.
				int f = _flocked & ~1;
				if (value)
				{
					f |= 1;
				}
				_flocked = (short)f;
			}
		}

		/// <summary>Sets the line style of the border for each side of a cell that use the <see cref="XLStyle"/> object.</summary>
		/// <param name="style">Line style of the border.</param>
		/// <remarks>
		/// <para>If the style is <see cref="XLLineStyleEnum.None"/>, no border will be drawn.</para>
		/// </remarks>
		public void SetBorderStyle(XLLineStyleEnum style)
		{
			BorderLeft = style;
			BorderTop = style;
			BorderRight = style;
			BorderBottom = style;
		}

		/// <summary>Sets the color style of the border for each side of a cell that use the <see cref="XLStyle"/> object.</summary>
		/// <param name="color">Color of the border</param>
		/// <remarks>If no borders have been specified, the style will inherit
		/// the border style from the style named <c>Normal</c>.</remarks>
		public void SetBorderColor(Color color)
		{
			BorderColorLeft = color;
			BorderColorTop = color;
			BorderColorRight = color;
			BorderColorBottom = color;
		}

		/// <summary>Gets or sets the line style of the known left border in a cell that use the <see cref="XLStyle"/> object.</summary>
		/// <value>Value of a <see cref="XLLineStyleEnum"/> that indicates the left border.</value>
		public XLLineStyleEnum BorderLeft
		{
			// The left word packs the left, right, top and bottom line styles in 4 bits each (bits
			// 0 to 15), the left colour in bits 16 to 22, the right colour in bits 23 to 29 and
			// the diagonal flags in bits 30 to 31.
			get { return (XLLineStyleEnum)(_icvLeft & 0x0F); }
			set
			{
				_icvLeft &= ~0x0F;
				_icvLeft |= (byte)value;
				SetBorderAttribute();
			}
		}

		/// <summary>Gets or sets the line style of the known right border in a cell that use the <see cref="XLStyle"/> object.</summary>
		/// <value>Value of a <see cref="XLLineStyleEnum"/> that indicates the right border.</value>
		public XLLineStyleEnum BorderRight
		{
			get { return (XLLineStyleEnum)((_icvLeft & 0xF0) >> 4); }
			set
			{
				_icvLeft &= ~0xF0;
				_icvLeft |= ((byte)value << 4);
				SetBorderAttribute();
			}
		}

		/// <summary>Gets or sets the line style of the known top border in a cell that use the <see cref="XLStyle"/> object.</summary>
		/// <value>Value of a <see cref="XLLineStyleEnum"/> that indicates the top border.</value>
		public XLLineStyleEnum BorderTop
		{
			get { return (XLLineStyleEnum)((_icvLeft & 0xF00) >> 8); }
			set
			{
				_icvLeft &= ~0xF00;
				_icvLeft |= ((byte)value << 8);
				SetBorderAttribute();
			}
		}

		/// <summary>Gets or sets the line style of the known bottom border in a cell that use the <see cref="XLStyle"/> object.</summary>
		/// <value>Value of a <see cref="XLLineStyleEnum"/> that indicates the bottom border.</value>
		public XLLineStyleEnum BorderBottom
		{
			get { return (XLLineStyleEnum)((_icvLeft & 0xF000) >> 12); }
			set
			{
				_icvLeft &= ~0xF000;
				_icvLeft |= ((byte)value << 12);
				SetBorderAttribute();
			}
		}
		/// <summary>
		/// The Border attribute is set when any side has a line style. Border colours and diagonals
		/// do not affect it.
		/// </summary>
		private void SetBorderAttribute()
		{
			bool b = true;
			if (BorderLeft == XLLineStyleEnum.None &&
				BorderRight == XLLineStyleEnum.None &&
				BorderTop == XLLineStyleEnum.None &&
				BorderBottom == XLLineStyleEnum.None)
				b = false;
			SetAttribute(AttributeFlags.Border, b);
		}

		/// <summary>Gets or sets the color of the known left border in a cell that use the <see cref="XLStyle"/> object.</summary>
		/// <value>Color of the left border.</value>
		public Color BorderColorLeft
		{
			// A colour index of 0 reads back as transparent, which is what setting a transparent
			// colour leaves behind.
			get { return ColorFromIndex((_icvLeft & 0x7F0000) >> 16); }
			set
			{
				_icvLeft &= ~0x7F0000;
				if (!IsTransparent(value))
				{
					// Palette indexes are at most 79, so they fit in the 7-bit field. The
					// window-text index 0x7FFF does not fit, so it is masked to 7 bits to stay
					// inside the field.
					_icvLeft |= ((IndexFromColor(value) & 0x7F) << 16);
				}
			}
		}

		/// <summary>Gets or sets the color of the known right border in a cell that use the <see cref="XLStyle"/> object.</summary>
		/// <value>Color of the right border.</value>
		public Color BorderColorRight
		{
			get { return ColorFromIndex((_icvLeft & 0x3F800000) >> 23); }
			set
			{
				_icvLeft &= ~0x3F800000;
				if (!IsTransparent(value))
				{
					_icvLeft |= ((IndexFromColor(value) & 0x7F) << 23);
				}
			}
		}

		/// <summary>Gets or sets the color of the known top border in a cell that use the <see cref="XLStyle"/> object.</summary>
		/// <value>Color of the top border.</value>
		public Color BorderColorTop
		{
			// The top word packs the top colour in bits 0 to 6, the bottom colour in bits 7 to 13,
			// the diagonal colour in bits 14 to 20, the diagonal style in bits 21 to 24 and the
			// fill flag in bit 26.
			get { return ColorFromIndex(_icvTop & 0x7F);}
			set
			{
				_icvTop &= ~0x7F;
				if (!IsTransparent(value))
				{
					// The ushort cast does not mask the value. A system-colour index above 127
					// is masked to 7 bits here so it stays out of other fields.
					_icvTop |= (ushort)(IndexFromColor(value) & 0x7F);
				}
			}
		}

		/// <summary>Gets or sets the color of the known bottom border in a cell that use the <see cref="XLStyle"/> object.</summary>
		/// <value>Color of the bottom border.</value>
		public Color BorderColorBottom
		{
			get { return ColorFromIndex((_icvTop & 0x3F80) >> 7); }
			set
			{
				_icvTop &= ~0x3F80;
				if (!IsTransparent(value))
				{
					_icvTop |= ((IndexFromColor(value) & 0x7F) << 7);
				}
			}
		}

		/// <summary>Gets or sets the diagonal direction of the border in a cell that use the <see cref="XLStyle"/> object.</summary>
		/// <value>Value of the <see cref="XLDiagonalFlags"/> that contains the direction of the diagonal.</value>
		public XLDiagonalFlags Diagonal
		{
			get { return (XLDiagonalFlags)((_icvLeft >> 30) & 0x03); }
			set
			{
				// Bits 30 to 31 hold the diagonal flags. For example, Forward plus Backward (3)
				// sets _icvLeft to 0xC0000000 plus the other bits.
				_icvLeft &= 0x3FFFFFFF;
				_icvLeft |= ((byte)value << 30);
			}
		}

		/// <summary>Gets or sets the line style of the known diagonal border in a cell that use the <see cref="XLStyle"/> object.</summary>
		/// <value>Line style of the known diagonal border.</value>
		public XLLineStyleEnum DiagonalStyle
		{
			// 31457280 is 0x1E00000, the four bits 21 to 24.
			get { return (XLLineStyleEnum)((_icvTop & 31457280) >> 21); }
			set
			{
				_icvTop &= ~31457280;
				_icvTop |= ((byte)value << 21);
			}
		}

		/// <summary>Gets or sets the color of the known diagonal border in a cell that use the <see cref="XLStyle"/> object.</summary>
		/// <value>Color of the diagonal border.</value>
		public Color DiagonalColor
		{
			get { return ColorFromIndex((_icvTop & 0x1FC000) >> 14); }
			set
			{
				_icvTop &= ~0x1FC000;
				if (!IsTransparent(value))
				{
					_icvTop |= ((IndexFromColor(value) & 0x7F) << 14);
				}
			}
		}


		#endregion

		#region Format machinery


		/// <summary>
		/// Built lazily on first use without locking. Concurrent first calls may each build the
		/// table, and the result is the same either way.
		/// </summary>
		private static Hashtable _fmts;

		/// <summary>Converts .NET number and date format strings to Excel 8 number and date format strings.</summary>
		/// <param name="fmt">.NET number and date format.</param>
		/// <returns>Excel 8 number and date format.</returns>
		public static string FormatDotNetToXL(string fmt)
		{
			fmt = FormatDotNetToXLInternal(fmt);
			fmt = fmt.Replace("'", "\"");
			return fmt;
		}

		private static string FormatDotNetToXLInternal(string fmt)
		{
			if (_fmts == null)
			{
				// Maps each single-letter .NET standard format to a case number in the switch
				// below. Any other string falls through to the character-replacement path.
				Hashtable fmts = new Hashtable(42, 0.5F);

				fmts.Add("c", 0);
				fmts.Add("C", 1);

				fmts.Add("n", 2);
				fmts.Add("N", 3);

				fmts.Add("D", 4);
				fmts.Add("d", 5);
				fmts.Add("t", 6);
				fmts.Add("T", 7);
				fmts.Add("f", 8);
				fmts.Add("F", 9);
				fmts.Add("g", 10);
				fmts.Add("G", 11);

				fmts.Add("m", 12);
				fmts.Add("M", 13);

				fmts.Add("r", 14);
				fmts.Add("R", 15);

				fmts.Add("s", 16);
				fmts.Add("u", 17);
				fmts.Add("U", 18);

				fmts.Add("y", 19);
				fmts.Add("Y", 20);

				_fmts = fmts;
			}

			// get out if nothing to format
			if (fmt == null || fmt.Length == 0)
			{
				// Null is returned as is. FormatDotNetToXL then throws when it calls Replace on
				// the null result.
				return fmt;
			}

			// get regional settings
			DateTimeFormatInfo dfmt = CultureInfo.CurrentCulture.DateTimeFormat;
			// The result depends on the current thread culture. For example, 2 decimal digits
			// turns "N" into "#,##0.00".
			NumberFormatInfo nfmt = CultureInfo.CurrentCulture.NumberFormat;

			// handle single-param formats (c,C,n,N,d,D,t,T,f,F,g,G,m,M,r,R,s,u,U,y,Y)
			switch (_fmts[fmt] == null ? -1 : (int)_fmts[fmt])
			{
				// 0 and 1 : currency (ignore currency symbol)
				case 0:
				case 1:
					// A fixed dollar-symbol accounting format is returned whatever the culture's
					// currency symbol is.
					return @"_(""$""* #,##0.00_);_(""$""* \(#,##0.00\);_(""$""* ""-""??_);_(@_)";

				// 2 and 3 : number
				case 2:
				case 3:
					fmt = @"#,##0";
					if (nfmt.NumberDecimalDigits > 0)
					{
						fmt += "." + new string('0', nfmt.NumberDecimalDigits);
					}
					return fmt;

				// 4 : long date
				case 4:
					return dfmt.LongDatePattern;

				// 5 : short date
				case 5:
					return dfmt.ShortDatePattern;

				// 6 : short time
				case 6:
					return dfmt.ShortTimePattern;

				// 7 : long time
				case 7:
					return dfmt.LongTimePattern;

				// 8 : long date and short time
				case 8:
					return dfmt.LongDatePattern + " " + dfmt.ShortTimePattern;

				// 9 : long date and long time
				case 9:
					return dfmt.LongDatePattern + " " + dfmt.LongTimePattern;

				// 10 : short date and short time
				case 10:
					return dfmt.ShortDatePattern + " " + dfmt.ShortTimePattern;

				// 11 : short date and long time
				case 11:
					return dfmt.ShortDatePattern + " " + dfmt.LongTimePattern;

				// 12 and 13 : month and day
				case 12:
				case 13:
					return dfmt.MonthDayPattern;

				// 14 and 15 : RFC1123
				case 14:
				case 15:
					return dfmt.RFC1123Pattern;

				// 16 : "s" (no equivalent in Excel)
				case 16:
					return dfmt.SortableDateTimePattern;

				// 17 : "u" (no equivalent in Excel)
				case 17:
					return dfmt.UniversalSortableDateTimePattern;

				// 18 : "U" (no equivalent in Excel)
				case 18:
					return dfmt.FullDateTimePattern;

				// 19 and 20 : year and month
				case 19:
				case 20:
					return dfmt.YearMonthPattern;
			}

			// format is time or date?
			if (fmt.ToLower().IndexOfAny(_timeChars) > -1)
			{
				// time or datetime
				fmt = fmt.Replace(".ff", ".00");
				fmt = fmt.Replace(".f", ".0");
				// If an AM/PM marker 't' is present, 'h' is raised to 'H', since the target format
				// makes hours 12-hour by itself when AM/PM appears.
				if (fmt.IndexOf('t') > -1) fmt = fmt.Replace('h', 'H');
				// "tt" must be replaced before the single "t", or it would turn into "A/PA/P".
				fmt = fmt.Replace("tt", "AM/PM");
				fmt = fmt.Replace("t", "A/P");
			}
			if (fmt.ToLower().IndexOfAny(_dateChars) > -1)
			{
				// date or datetime
				fmt = fmt.Replace('M', 'm');
				fmt = fmt.Replace('d', 'D');
				fmt = fmt.Replace('y', 'Y');
			}

			// return
			fmt = fmt.Replace('?', '#');
			return fmt;
		}

		/// <summary>Converts a custom Excel number and date format to a number and date format that
		/// is recognized by the .NET Framework.</summary>
		/// <param name="fmt">Custom Excel number and date format to convert.</param>
		/// <returns>Converted .NET number format or date format.</returns>
		public static string FormatXLToDotNet(string fmt)
		{
			// ignore empty formats
			if (fmt == null || fmt.Length == 0)
			{
				return fmt;
			}

			// remove brackets and strings
			fmt = _rxBrackets.Replace(fmt, string.Empty);
			fmt = fmt.Replace("\\", string.Empty);
			fmt = fmt.Replace("_(", string.Empty);
			fmt = fmt.Replace("_)", string.Empty);
			fmt = fmt.Replace("*", string.Empty);

			// format is time or date?
			if (fmt.ToLower().IndexOfAny(_timeChars) > -1)
			{
				// time or datetime
				fmt = fmt.Replace('h', 'H');
				fmt = fmt.Replace('M', 'm');
				fmt = fmt.Replace('S', 's');
				// ".00" is replaced before ".0" so that two decimal places become "ff" and not
				// "f0".
				fmt = fmt.Replace(".00", ".ff");
				fmt = fmt.Replace(".0", ".f");
				fmt = Regex.Replace(fmt, "am/pm", "tt", RegexOptions.IgnoreCase);
				fmt = Regex.Replace(fmt, "a/p", "t", RegexOptions.IgnoreCase);
				// With an AM/PM marker present, hours go back to 12-hour 'h', undoing the 'H' set
				// just above.
				if (fmt.IndexOf('t') > -1) fmt = fmt.Replace('H', 'h');
			}
			if (fmt.ToLower().IndexOfAny(_dateChars) > -1)
			{
				// date or datetime
				fmt = Regex.Replace(fmt, @"(?<![hH][^a-zA-Z]*)(?<!m)m+(?!m)(?![^a-zA-Z]*s)", new MatchEvaluator(UpperMatch));
				fmt = fmt.Replace('D', 'd');
				fmt = fmt.Replace('Y', 'y');
			}

			// done
			return fmt;
		}

		#endregion

		#region Private helpers

		private static string UpperMatch(Match m)
		{
			return m.Value.ToUpper();
		}

		private bool IsTransparent(Color clr)
		{
			// Only alpha is checked, so any fully transparent colour counts as transparent
			// whatever its RGB values.
			return clr.A == 0;
		}

		/// <summary>Determines whether the specified object is equal to the current object.</summary>
		/// <param name="obj">Object to compare.</param>
		/// <returns>True if the objects should be considered equal.</returns>
		public override bool Equals(object obj)
		{
			XLStyle style = obj as XLStyle;
			if (style == null)
				return false;

			if ((style.Font == null) && (this.Font != null))
				return false;
			if ((style.Font != null) && (this.Font == null))
				return false;
			if ((style.Font != null) && !style.Font.Equals(this.Font))
				return false;
			if (!style.ForeColor.Equals(this.ForeColor))
				return false;
			if (!style.BackColor.Equals(this.BackColor))
				return false;
			if (!style.Format.Equals(this.Format))
				return false;
			if (!style.AlignHorz.Equals(this.AlignHorz))
				return false;
			if (!style.AlignVert.Equals(this.AlignVert))
				return false;
			if (!style.WordWrap.Equals(this.WordWrap))
				return false;
			if (!style.Rotation.Equals(this.Rotation))
				return false;
			if (style.BorderLeft != this.BorderLeft)
				return false;
			if (style.BorderTop != this.BorderTop)
				return false;
			if (style.BorderRight != this.BorderRight)
				return false;
			if (style.BorderBottom != this.BorderBottom)
				return false;
			if (style.BorderColorLeft != this.BorderColorLeft)
				return false;
			if (style.BorderColorTop != this.BorderColorTop)
				return false;
			if (style.BorderColorRight != this.BorderColorRight)
				return false;
			if (style.BorderColorBottom != this.BorderColorBottom)
				return false;
			if (style.Diagonal != this.Diagonal)
				return false;
			if (style.DiagonalStyle != this.DiagonalStyle)
				return false;
			if (style.DiagonalColor != this.DiagonalColor)
				return false;

			return true;
		}

		/// <summary>Gets a hash code that's calculated from the object's attributes.</summary>
		/// <returns>Hash code value.</returns>
		public override int GetHashCode()
		{
			// Uses the default reference hash, so two equal styles can give different hashes and
			// will not match as keys in hashed collections.
			return base.GetHashCode ();
		}

		/// <summary>
		/// Lower-case markers tested against the lowered format. The '/' date marker also appears
		/// in AM/PM and A/P, so those formats take the date branch too.
		/// </summary>
		static char[] _timeChars = new char[] { 's', 'a', ':' };
		static char[] _dateChars = new char[] { 'd', 'y', '/' };
		/// <summary>
		/// Matches a bracketed section with no closing bracket inside it, such as "[Red]". Nested
		/// brackets are not handled.
		/// </summary>
		static Regex _rxBrackets = new Regex(@"\[[^\]]*\]", RegexOptions.Compiled);

		#endregion
	}
}
