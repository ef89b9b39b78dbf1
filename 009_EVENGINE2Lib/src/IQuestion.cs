/*
 * Declares the dual COM question interface: indexed preview getters, recalculation, response
 * scoring and detaching.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace EVENGINE2Lib
{
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	[Guid("EAFD6C33-2957-11D8-9829-006008B066AC")]
	public interface IQuestion
	{
		/// <summary>
		/// SpecialName with the get_ prefix marks these as indexed property getters that take an
		/// argument, which C# cannot declare as properties.
		/// </summary>
		[DispId(12), SpecialName]
		[return: MarshalAs(UnmanagedType.BStr)]
		string get_FeedbackPreviewText([In] FeedbackType type);
		[DispId(18), SpecialName]
		[return: MarshalAs(UnmanagedType.BStr)]
		string get_StateStandard([In] int stateIndex);
		[DispId(0x60020027)]
		void Recalculate();
		/// <summary>
		/// ScoreResponse returns a bool verdict, while ScoreResponseWithPoints returns a double
		/// score for the same response string.
		/// </summary>
		[DispId(0x60020028)]
		bool ScoreResponse([MarshalAs(UnmanagedType.BStr), In] string studentResponse);
		[DispId(0x60020029)]
		double ScoreResponseWithPoints([In, MarshalAs(UnmanagedType.BStr)] string studentResponse);
		[DispId(0x6002002A)]
		void _Detach();
	}
}
