/*
 * Reads a BIFF stream one record at a time. Each record is a 16-bit code, a 16-bit size and that
 * many payload bytes. Read loads the next payload into a reusable buffer and wraps it in a second
 * reader, so every typed read method works only inside the current record. ReadString follows a
 * string that runs past the end of a record, and ToRK unpacks compact numeric cell values. Read
 * must be called before any payload read, because the payload reader is unset until then.
 */
using System;
using System.IO;

namespace C1.ZenraFen
{
	internal class BiffReader
	{
		internal Stream _stream;
		internal BinaryReader _brStream;
		/// <summary>
		/// Reads only the current record's payload. It is null after Read meets an empty record.
		/// </summary>
		internal BinaryReader _br;

		internal ushort _code;
		internal short _size;
		internal byte[] _buf;

		//--------------------------------------------------------------------------
		// object creation/disposal:

		internal BiffReader(Stream stream)
		{
			_stream = stream;
			_brStream = new BinaryReader(stream);
		}

		//--------------------------------------------------------------------------
		// additional methods
		internal void Read()
		{
			_code = (ushort)_brStream.ReadInt16();
			_size = _brStream.ReadInt16();
			_br = null;
			if (_size < 0)
			{
				throw new IOException("Invalid File Format.");
			}
			if (_size > 0)
			{
				// The buffer is reused across records and only grows, so it can be longer than the
				// current payload.
				if (_buf == null || _buf.Length < _size)
				{
					_buf = new Byte[_size];
				}
				int read = 0;
				// Stream.Read may return fewer bytes than requested, so the loop runs until the
				// whole payload has arrived. A zero return means the stream ended partway through
				// a record.
				while (read < _size)
				{
					int n = _stream.Read(_buf, read, _size - read);
					if (n <= 0)
					{
						throw new EndOfStreamException();
					}
					read += n;
				}

				// Bounding the stream to _size keeps payload reads from running into leftover
				// bytes of an earlier, longer record.
				MemoryStream mstream = new MemoryStream(_buf, 0, _size);
				_br = new BinaryReader(mstream);
			}
		}

		internal BiffCode PeekCode()
		{
			// Returns the next record's code without consuming it. The underlying stream must
			// support seeking.
			long pos = _brStream.BaseStream.Position;
			BiffCode code = (BiffCode)(ushort)_brStream.ReadInt16();
			_brStream.BaseStream.Position = pos;
			return code;
		}

		// properties

		internal BiffCode Code
		{
			get
			{
				return (BiffCode)_code;
			}
		}

		internal long Position
		{
			get
			{
				// The offset is measured within the current record's payload, not within the file.
				return (_br.BaseStream.Position);
			}
			set
			{
				_br.BaseStream.Position = value;
			}
		}

		// additional methods
		internal byte ReadByte()
		{
			return _br.ReadByte();
		}

		internal Byte[] ReadBytes(int count)
		{
			return _br.ReadBytes(count);
		}

		internal Int16 ReadInt16()
		{
			return _br.ReadInt16();
		}

		internal Int32 ReadInt32()
		{
			return _br.ReadInt32();
		}

		internal UInt16 ReadUInt16()
		{
			return _br.ReadUInt16();
		}

		internal UInt32 ReadUInt32()
		{
			return _br.ReadUInt32();
		}

		internal Double ReadDouble()
		{
			return _br.ReadDouble();
		}

		internal Double ReadRK()
		{
			return ToRK(ReadInt32());
		}

		internal String ReadString()
		{
			return ReadString(false, -1);
		}

		internal String ReadString(bool byteLength)
		{
			return ReadString(byteLength, -1);
		}

		internal UInt16 ReadIXFE()
		{
			return _br.ReadUInt16();
		}

		private String ReadString(bool byteLength, int len)
		{
			String text = String.Empty;
			int crun = 0;
			int cbExtRst = 0;
			int bytesLeft;
			int count;

			for (;;)
			{
				bytesLeft = _size - (int)this.Position;

				// With fewer than 4 bytes left, the string header cannot start in this record, so
				// reading moves on to the next one.
				while (bytesLeft < 4)
				{
					Read();
					bytesLeft = _size - (int)this.Position;
				}

				// After the first pass len stays non-negative. A continuation record therefore
				// starts with only a flag byte and no length.
				if (len < 0)
				{
					len = byteLength ? ReadByte() : ReadUInt16();
				}

				// Flag bit 0 means two bytes per character. Bit 3 adds a 16-bit run count and bit
				// 2 adds a 32-bit extra-data size. Both totals add up across continuation pieces.
				byte f = ReadByte();
				bool unicode = ((f & 1) != 0);
				bool extRst = ((f & 4) != 0);
				bool richText = ((f & 8) != 0);
				if (richText)
				{
					crun += ReadUInt16();
				}
				if (extRst)
				{
					int cb = ReadInt32();
					if (cb < 0)
					{
						throw new IOException("Invalid File Format.");
					}
					cbExtRst += cb;
				}

				count = unicode ? 2 * len : len;
				Byte[] bytes = _br.ReadBytes(count);
				String part = unicode
					? System.Text.Encoding.Unicode.GetString(bytes)
					: System.Text.Encoding.Default.GetString(bytes);
				text += part;

				// A short read means the record ended inside the string. The next record restarts
				// with a flag byte, and len drops by the characters already read.
				if (bytes.Length >= count)
				{
					break;
				}

				// string continues in the next record
				Read();
				len -= part.Length;
				if (len <= 0)
				{
					break;
				}
			}

			if (crun > 0 || cbExtRst > 0)
			{
				// Each format run takes 4 bytes. For example, 2 runs plus 10 extra bytes skips 18
				// bytes, crossing at most one record boundary.
				count = 4 * crun + cbExtRst; // size of FormatRun plus size of ExtRst
				bytesLeft = _size - (int)this.Position; // bytes left in this record
				if (count > bytesLeft)
				{
					_br.ReadBytes(bytesLeft);
					Read();
					count -= bytesLeft;
				}
				_br.ReadBytes(count);
			}
			return text;
		}

		internal static double ToRK(int rk)
		{
			double d = 0;

			// Bit 1 marks an integer held in the upper 30 bits. For example, rk=402 gives 402>>2 =
			// 100, and rk=403 also has bit 0 set, so it gives 1.
			if ((rk & 2) != 0)
			{
				d = (rk >> 2);
			}
			else
			{
				// The upper 30 bits become the high 32 bits of a little-endian double whose low 32
				// bits are zero.
				MemoryStream ms = new MemoryStream();
				BinaryWriter bw = new BinaryWriter(ms);
				bw.Write((int)0);
				bw.Write(rk & (~3));
				ms.Position = 0;
				BinaryReader br = new BinaryReader(ms);
				d = br.ReadDouble();
			}

			if ((rk & 1) != 0)
			{
				d /= 100;
			}
			return d;
		}
	}
}
