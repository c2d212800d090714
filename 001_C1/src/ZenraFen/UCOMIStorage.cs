/*
 * Declares an IUnknown-based COM interface, imported by its GUID, whose members create and open
 * child streams and storages, copy, move elements and commit changes. Calls go through vtable
 * slots in declaration order, so these seven members must keep their order and nothing may be
 * inserted before them.
 */
using System;
using System.Runtime.InteropServices;

namespace C1.ZenraFen
{
	/// <summary>
	/// COM interop.
	/// </summary>
	[ComImport]
	[Guid("0000000B-0000-0000-C000-000000000046")]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	#pragma warning disable 108
	internal interface UCOMIStorage
	#pragma warning restore 108
	{
		// Method declarations.
		[return:MarshalAs(UnmanagedType.I4)]
		int CreateStream(
			[MarshalAs(UnmanagedType.LPWStr)]
			String wcsName,
			[MarshalAs(UnmanagedType.U4)]
			int grfMode,
			[MarshalAs(UnmanagedType.U4)]
			int reserved1,
			[MarshalAs(UnmanagedType.U4)]
			int reserved2,
			out
			UCOMIStream ppstm);

		[return:MarshalAs(UnmanagedType.I4)]
		int OpenStream(
			[MarshalAs(UnmanagedType.LPWStr)]
			String wcsName,
			IntPtr reserved1,
			[MarshalAs(UnmanagedType.U4)]
			int grfMode,
			[MarshalAs(UnmanagedType.U4)]
			int reserved2,
			out
			UCOMIStream ppstm);

		[return:MarshalAs(UnmanagedType.I4)]
		int CreateStorage(
			[MarshalAs(UnmanagedType.LPWStr)]
			String wcsName,
			[MarshalAs(UnmanagedType.U4)]
			int grfMode,
			[MarshalAs(UnmanagedType.U4)]
			int reserved1,
			[MarshalAs(UnmanagedType.U4)]
			int reserved2,
			out
			UCOMIStorage ppstg);

		/// <summary>
		/// pstgPriority and snbExclude are raw pointers, so passing IntPtr.Zero sends a null
		/// pointer to the native method.
		/// </summary>
		[return:MarshalAs(UnmanagedType.I4)]
		int OpenStorage(
			[MarshalAs(UnmanagedType.LPWStr)]
			String wcsName,
			IntPtr pstgPriority,
			[MarshalAs(UnmanagedType.U4)]
			int grfMode,
			IntPtr snbExclude,
			[MarshalAs(UnmanagedType.U4)]
			int reserved,
			out
			UCOMIStorage ppstg);

		[return:MarshalAs(UnmanagedType.I4)]
		int CopyTo(
			int ciidExclude,
			IntPtr rgiidExclude,
			IntPtr snbExclude,
			out
			UCOMIStorage ppstg);

		[return:MarshalAs(UnmanagedType.I4)]
		int MoveElementTo(
			[MarshalAs(UnmanagedType.LPWStr)]
			String wcsName,
			IntPtr pstgDest,
			[MarshalAs(UnmanagedType.LPWStr)]
			String pwcsNewName,
			[MarshalAs(UnmanagedType.U4)]
			int grfFlags);

		/// <summary>
		/// PreserveSig makes Commit return the native HRESULT as is rather than raising it as an
		/// exception, so callers must check the code.
		/// </summary>
		[PreserveSig]
		int Commit(
			int grfCommitFlags);
	}
}
