/*
 * Declares the dual COM interface for loading, saving and querying a data set, either by file name
 * or through an IStream. Calls reach the COM object by the fixed DispIds shown, so each id must
 * match the object's type library.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace EVENGINE2Lib
{
	[ComImport]
	[Guid("EAFD6C30-2957-11D8-9829-006008B066AC")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface IDataAccess
	{
		[DispId(0x60020000)]
		void LoadFile([In, MarshalAs(UnmanagedType.BStr)] string fileName);
		[DispId(0x60020001)]
		void LoadStream([In, MarshalAs(UnmanagedType.Interface)] IStream pIStream);
		[DispId(0x60020002)]
		void Unload();
		[DispId(0x60020003)]
		void SaveFile([In, MarshalAs(UnmanagedType.BStr)] string fileName, FileFormat format);
		[DispId(0x60020004)]
		void SaveStream([In, MarshalAs(UnmanagedType.Interface)] IStream pIStream, FileFormat format);
		[DispId(0x60020005)]
		int GetQuestionCount([In] QuestionType type);
		[DispId(0x60020006)]
		int GetNarrativeCount();
		[DispId(0x60020007)]
		int GetMatchingGroupCount();
		[DispId(0x6002001B)]
		void Recalculate([In] int hwndProgressCtrl);
		[DispId(0x6002001C)]
		void Scramble([In] bool scrambleSections, [In] bool scrambleQuestions, [In] bool scrambleChoices, [In] bool preserveGroups, [In] int hwndProgressCtrl);
		[DispId(0x6002001D)]
		void Unscramble([In] int hwndProgressCtrl);
	}
}
