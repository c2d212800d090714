/*
 * Defines two fixed-layout BIFF records: the stream header and a style entry. Each can be built
 * from values, parsed from a BiffReader or saved through a BiffWriter. Parsing and saving visit
 * the fields in the same order, so a record that is read and saved again keeps its bytes.
 */
using System;

namespace C1.ZenraFen
{
	internal class BiffRecordBOF
	{
		/// <summary>
		/// Matches the four shorts and two uints written by Save: 8 plus 8 bytes.
		/// </summary>
		private const short _size = 16;
		
		private short _vers;
		private short _dt;
		private short _rupBuild;
		private short _rupYear;
		private uint _bfh;
		private uint _sfo;

		//--------------------------------------------------------------------------
		// object creation/disposal:

		internal BiffRecordBOF(StreamType streamType)
		{
			_vers = 0x600;
			// The stream type is stored raw in _dt and returned as-is by StreamType.
			_dt = (short)streamType;
			_rupBuild = 0xDBB;
			_rupYear = 0x7CC;
			_bfh = 16577;
			_sfo = 0x106;
		}
		
		internal BiffRecordBOF(BiffReader br)
		{
			_vers = br.ReadInt16();
			_dt = br.ReadInt16();
			_rupBuild = br.ReadInt16();
			_rupYear = br.ReadInt16();
			_bfh = br.ReadUInt32();
			_sfo = br.ReadUInt32();
		}
		
		//--------------------------------------------------------------------------
		// additional public methods
		
		internal void Save(BiffWriter bw)
		{
			// Open buffers the fields, and Close then writes the code and the 16-byte length ahead
			// of them.
			bw.Open(BiffCode.BOF);
			bw.Write(_vers);
			bw.Write(_dt);
			bw.Write(_rupBuild);
			bw.Write(_rupYear);
			bw.Write(_bfh);
			bw.Write(_sfo);
			bw.Close();
		}
		
		//--------------------------------------------------------------------------
		// properties
		internal StreamType StreamType
		{
			get{return (StreamType)_dt;}
		}

		internal bool IsExcel97
		{
			get
			{
				return _vers == 0x600;
			}
		}
	}
	/// <summary>
	/// Stores information about the properties of a style XF record.
	/// </summary>
	/// <seealso cref="BiffRecordXF"/>
	internal class BiffRecordStyle
	{
		internal UInt16 _ixfe;
		internal byte _istyBuiltIn;
		internal byte _iLevel;

		internal BiffRecordStyle(BiffReader br)
		{
			_ixfe = br.ReadIXFE();
			_istyBuiltIn = br.ReadByte();
			_iLevel = br.ReadByte();
		}

		/// <summary>
		/// The arguments are narrowed to the record's 16-bit and 8-bit field widths.
		/// </summary>
		internal BiffRecordStyle(uint ixfe, int isstyBuiltIn, int iLevel)
		{
			_ixfe = (UInt16)ixfe;
			_istyBuiltIn = (byte)isstyBuiltIn;
			_iLevel = (byte)iLevel;
		}

		internal void Save(BiffWriter bw)
		{
			bw.Open(BiffCode.STYLE);
			bw.Write(_ixfe);
			bw.Write(_istyBuiltIn);
			bw.Write(_iLevel);
			bw.Close();
		}
	}
}
