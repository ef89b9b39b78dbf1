/*
 * Declares the dual COM interface for a narrative, exposing only _Detach at its fixed DispId.
 */
using System;
using System.Runtime.InteropServices;

namespace EVENGINE2Lib
{
	[ComImport]
	[Guid("EAFD6C35-2957-11D8-9829-006008B066AC")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface INarrative
	{
		[DispId(0x60020007)]
		void _Detach();
	}
}
