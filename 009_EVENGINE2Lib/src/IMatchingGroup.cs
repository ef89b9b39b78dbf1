/*
 * Declares a read-only dual COM view of a matching group: two ids, preview text and a recalc flag
 * through DispIds 1 to 4, plus _Detach.
 */
using System;
using System.Runtime.InteropServices;

namespace EVENGINE2Lib
{
	[ComImport]
	[Guid("EAFD6C37-2957-11D8-9829-006008B066AC")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface IMatchingGroup
	{
		[DispId(1)]
		int BankID { [DispId(1)] get; }
		[DispId(2)]
		int GroupID { [DispId(2)] get; }
		/// <summary>
		/// The BSTR return is marshaled to a .NET string.
		/// </summary>
		[DispId(3)]
		string PreviewText { [DispId(3)] [return: MarshalAs(UnmanagedType.BStr)] get; }
		[DispId(4)]
		bool CanRecalc { [DispId(4)] get; }
		[DispId(0x60020004)]
		void _Detach();
	}
}
