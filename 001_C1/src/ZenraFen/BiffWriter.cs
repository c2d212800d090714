/*
 * Writes BIFF records to a stream. Open starts buffering one record's payload in memory, the Write
 * methods append to it, and Close writes the code, a 16-bit payload length and the payload to the
 * target stream. Calls must run Open, then writes, then Close, since there is no buffer between
 * records. WriteString itself closes and reopens records to split long strings into CONTINUE
 * records.
 */
using System;
using System.IO;
using System.Text;

namespace C1.ZenraFen
{
	internal class BiffWriter
	{
		internal Stream _stream;
		internal BinaryWriter _bw;
		internal ushort _code;

		//--------------------------------------------------------------------------
		// object creation/disposal:

		internal BiffWriter(Stream stream)
		{
			_stream = stream;
		}

		internal void Open(BiffCode code)
		{
			MemoryStream mstream = new MemoryStream();
			_bw = new BinaryWriter(mstream);
			_code = (ushort)code;
		}

		internal void Close()
		{
			MemoryStream mstream = _bw.BaseStream as MemoryStream;
			Byte[] bytes = mstream.ToArray();
			BinaryWriter bw = new BinaryWriter(_stream);
			bw.Write(_code);
			// The length goes before the payload, so a reader can size its buffer before reading
			// the data.
			bw.Write((short)bytes.Length);
			_stream.Write(bytes, 0, bytes.Length);

			_bw = null;
			mstream.Close();
		}

		// additional methods
		internal void Write(byte value)
		{
			_bw.Write(value);
		}

		internal void Write(Byte[] value)
		{
			_bw.Write(value);
		}

		internal void Write(Int16 value)
		{
			_bw.Write(value);
		}

		internal void Write(Int32 value)
		{
			_bw.Write(value);
		}

		internal void Write(UInt16 value)
		{
			_bw.Write(value);
		}

		internal void Write(UInt32 value)
		{
			_bw.Write(value);
		}

		internal void Write(Double value)
		{
			_bw.Write(value);
		}

		internal void Write(String value)
		{
			WriteString(value, false);
		}

		internal void WriteShortString(String value)
		{
			WriteString(value, true);
		}

		private void WriteString(String value, bool byteLength)
		{
			if (value.Length > 32767)
			{
				value = value.Substring(0, 32767);
			}

			Byte[] bUnicode = Encoding.Unicode.GetBytes(value);
			Byte[] bDefault = Encoding.Default.GetBytes(value);
			bool compressed = false;

			// A string is stored one byte per character only when each default-encoding byte
			// equals the low UTF-16 byte and the high byte is zero. For example, "Ab" gives
			// Unicode 41 00 62 00 and default 41 62, so it is compressed.
			if (bUnicode.Length == 2 * bDefault.Length)
			{
				compressed = true;
				for (int i = 0; i < bDefault.Length && compressed != false; i++)
				{
					if (bUnicode[2 * i] != bDefault[i] || bUnicode[2 * i + 1] != 0)
					{
						compressed = false;
					}
				}
			}

			Byte[] bytes = compressed ? bDefault : bUnicode;

			// break up into CONTINUE records:
			int recordSize = (byteLength ? 1 : 2) + bytes.Length + 1;
			// Adds the length prefix, flag byte and data to what this record already holds. If the
			// sum exceeds 8214, the string starts in a fresh CONTINUE record.
			int total = (int)this._bw.BaseStream.Length + recordSize;

			if (total > 8214)
			{
				Close();
				Open(BiffCode.CONTINUE);
			}

			// Write length of string:
			if (byteLength)
			{
				// The prefix counts characters, not bytes.
				_bw.Write((Byte)value.Length);
			}
			else
			{
				_bw.Write((Int16)value.Length);
			}

			int maxSize = 8214;
			// Each chunk gets its own flag byte. For example, a 10000-byte string writes 8214
			// bytes here and the remaining 1786 in one CONTINUE record.
			for (int offset = 0; offset < bytes.Length; offset += maxSize)
			{
				// close and open new continue record:
				if (offset > 0)
				{
					Close();
					Open(BiffCode.CONTINUE);
				}

				int chunkSize = Math.Min(maxSize, bytes.Length - offset);
				_bw.Write(compressed ? (byte)0 : (byte)1);
				_bw.Write(bytes, offset, chunkSize);
			}
		}
	}
}
