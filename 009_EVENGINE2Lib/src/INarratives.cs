/*
 * Declares a COM collection of narratives that is indexed through Item and can be enumerated from
 * .NET.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Reflection;

namespace EVENGINE2Lib
{
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	[Guid("EAFD6C36-2957-11D8-9829-006008B066AC")]
	[DefaultMember("Item")]
	public interface INarratives : IEnumerable
	{
		/// <summary>
		/// DispId 0 makes Item the default member; both the index and the result travel as
		/// VARIANTs.
		/// </summary>
		[DispId(0)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object Item([In, MarshalAs(UnmanagedType.Struct)] object index);
		/// <summary>
		/// DispId -4 is the COM _NewEnum slot; the custom marshaler wraps the returned IEnumVARIANT
		/// as an IEnumerator so foreach works.
		/// </summary>
		[DispId(-4), TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		new IEnumerator GetEnumerator();
	}
}
