/*
 * Declares a dual COM interface whose one method maps a state name to an integer index.
 */
using System;
using System.Runtime.InteropServices;

namespace EVENGINE2Lib
{
	[ComImport]
	[Guid("EAFD6C32-2957-11D8-9829-006008B066AC")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface IPreferences
	{
		[DispId(0x60020006)]
		int StateNameToIndex([In, MarshalAs(UnmanagedType.BStr)] string stateName);
	}
}
