// Stands in for the Windows API OLE32.DLL (StgCreateDocfile, StgOpenStorage and the IStorage and
// IStream objects they hand out), which exists only on Windows. The compound file (.xls) is read
// and written with the NuGet package OpenMcdf, behind the same UCOMIStorage/UCOMIStream use.
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using OpenMcdf;

namespace C1.ZenraFen
{
	internal partial class C1OleStorage
	{
		const int STG_E_FILENOTFOUND = unchecked((int)0x80030002);

		// Functions to create and open OLE compound documents; 0 on success, else an error code.
		private static int StgCreateDocfile(string wcsName, int grfMode, int reserved, out UCOMIStorage storage)
		{
			storage = null;
			try { storage = new McdfStorage(RootStorage.Create(wcsName)); return 0; }
			catch (Exception e) { return e.HResult; }
		}
		private static int StgOpenStorage(string wcsName, IntPtr pstgPriority, int grfMode, IntPtr snbExclude, int reserved, out UCOMIStorage storage)
		{
			storage = null;
			try { storage = new McdfStorage(RootStorage.OpenRead(wcsName)); return 0; }
			catch (Exception e) { return e.HResult; }
		}

		class McdfStorage : UCOMIStorage
		{
			RootStorage _root;
			List<Stream> _streams = new List<Stream>();

			internal McdfStorage(RootStorage root) { _root = root; }

			public int CreateStream(string wcsName, int grfMode, int reserved1, int reserved2, out UCOMIStream ppstm)
			{
				ppstm = null;
				try { ppstm = Add(_root.CreateStream(wcsName)); return 0; }
				catch (Exception e) { return e.HResult; }
			}
			public int OpenStream(string wcsName, IntPtr reserved1, int grfMode, int reserved2, out UCOMIStream ppstm)
			{
				ppstm = null;
				CfbStream s;
				if (!_root.TryOpenStream(wcsName, out s))
					return STG_E_FILENOTFOUND;
				ppstm = Add(s);
				return 0;
			}
			McdfStream Add(CfbStream s)
			{
				_streams.Add(s);
				return new McdfStream(s);
			}

			// The owner commits when it is done with the file: write out all streams and let go of it.
			public int Commit(int grfCommitFlags)
			{
				if (_root == null)
					return 0;
				foreach (Stream s in _streams)
					s.Dispose();
				_root.Dispose();
				_root = null;
				return 0;
			}

			public int CreateStorage(string wcsName, int grfMode, int reserved1, int reserved2, out UCOMIStorage ppstg) { throw new NotSupportedException(); }
			public int OpenStorage(string wcsName, IntPtr pstgPriority, int grfMode, IntPtr snbExclude, int reserved, out UCOMIStorage ppstg) { throw new NotSupportedException(); }
			public int CopyTo(int ciidExclude, IntPtr rgiidExclude, IntPtr snbExclude, out UCOMIStorage ppstg) { throw new NotSupportedException(); }
			public int MoveElementTo(string wcsName, IntPtr pstgDest, string pwcsNewName, int grfFlags) { throw new NotSupportedException(); }
		}

		class McdfStream : UCOMIStream
		{
			Stream _s;

			internal McdfStream(Stream s) { _s = s; }

			public void Read(byte[] pv, int cb, IntPtr pcbRead)
			{
				int read = 0, n;
				while (read < cb && (n = _s.Read(pv, read, cb - read)) > 0)
					read += n;
				if (pcbRead != IntPtr.Zero)
					Marshal.WriteInt32(pcbRead, read);
			}
			public void Write(byte[] pv, int cb, IntPtr pcbWritten)
			{
				_s.Write(pv, 0, cb);
				if (pcbWritten != IntPtr.Zero)
					Marshal.WriteInt32(pcbWritten, cb);
			}
			// STREAM_SEEK_SET/CUR/END have the values of SeekOrigin.Begin/Current/End.
			public void Seek(long dlibMove, int dwOrigin, IntPtr plibNewPosition)
			{
				long pos = _s.Seek(dlibMove, (SeekOrigin)dwOrigin);
				if (plibNewPosition != IntPtr.Zero)
					Marshal.WriteInt64(plibNewPosition, pos);
			}
			public void SetSize(long libNewSize) { _s.SetLength(libNewSize); }
			public void Commit(int grfCommitFlags) { _s.Flush(); }

			public void CopyTo(UCOMIStream pstm, long cb, IntPtr pcbRead, IntPtr pcbWritten) { throw new NotSupportedException(); }
			public void Revert() { throw new NotSupportedException(); }
			public void LockRegion(long libOffset, long cb, int dwLockType) { throw new NotSupportedException(); }
			public void UnlockRegion(long libOffset, long cb, int dwLockType) { throw new NotSupportedException(); }
			public void Stat(out STATSTG pstatstg, int grfStatFlag) { throw new NotSupportedException(); }
			public void Clone(out UCOMIStream ppstm) { throw new NotSupportedException(); }
		}
	}
}
