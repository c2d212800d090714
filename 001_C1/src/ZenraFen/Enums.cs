using System;

// internal enums and constants
namespace C1.ZenraFen
{
	/// <summary>
	/// Record type codes written as the header of each record in the binary stream. The values must
	/// match the file format exactly.
	/// </summary>
	internal enum BiffCode : ushort
	{
		BOF					= 0x0809,
		EOF					= 0x000A,
		FONT				= 0x0031,
		FORMAT				= 0x041E,
		STYLE				= 0x0293,
		XF					= 0x00E0,
		SST					= 0x00FC,
		CONTINUE			= 0x003C,
		WINDOW1				= 0x003D,
		WINDOW2				= 0x023E,
		BOUNDSHEET			= 0x0085,
		DIMENSIONS			= 0x0200,
		DEFROWHEIGHT		= 0x0225,
		DEFCOLWIDTH			= 0x0055,
		STANDARDWIDTH		= 0x0099,
		ROWINFO				= 0x0208,
		COLINFO				= 0x007D,
		LABELSST			= 0x00FD,
		NUMBER				= 0x0203,
		RK					= 0x027E,
		MULRK				= 0x00BD,
		MULBLANK			= 0x00BE,
		FORMULA				= 0x0006,
		BLANK				= 0x0201,
		BOOLERR				= 0x0205,
		LABEL				= 0x0204,
		PALETTE				= 0x0092,
		STRINGRESULT		= 0x0207,
		MERGEDCELLS			= 0x00E5,
		HLINK				= 0x01B8,
		WRITEACCESS			= 0x005C
	}
	internal enum StreamType
	{
		/// <summary>
		/// Substream kinds carried in the BOF record that opens each workbook section.
		/// </summary>
		GLOBALS				= 0x0005,
		SHEET				= 0x0010,
		CHART				= 0x0020,
	}

	/// <summary>
	/// Flags that allow you to specify which attributes to apply from a given style.
	/// </summary>
	[Flags]
	internal enum AttributeFlags
	{
		// ATTR_
		/// <summary>Numeric format.</summary>
		Format				= 0x04,
		/// <summary>Font settings.</summary>
		Font				= 0x08,
		/// <summary>Horizontal and vertical alignment.</summary>
		Align				= 0x10,
		/// <summary>Border properties.</summary>
		Border				= 0x20,
		/// <summary>Fill pattern.</summary>
		Background			= 0x40,
		/// <summary>Cell protection.</summary>
		Protection			= 0x80,
		/// <summary>
		/// The bits of these flags match the attribute byte of the XF record. Bits 0 and 1 are
		/// never used and are cleared by UpdateGDI.
		/// </summary>
		None				= 0,
		All					= Format | Font | Align | Border | Background | Protection,
	}

}
