/*
 * Declares the COM coclass for data access and the matching-groups collection interface.
 * DataAccessClass has no bodies here: each extern member forwards to the COM object by DispId.
 * ComSourceInterfaces names _IDataEvents as its event source, so the OnLoadData and OnUnLoadData
 * events come from that interface.
 */
namespace EVENGINE2Lib {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Reflection;
    using System.Collections;
    
    
    /// <summary>
    /// FCanCreate lets the class be created with new, which creates the COM object registered under
    /// this GUID.
    /// </summary>
    [Guid("EAFD6C22-2957-11D8-9829-006008B066AC")]
    [ComSourceInterfaces("EVENGINE2Lib._IDataEvents\0\0")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class DataAccessClass : IDataAccess, DataAccess, _IDataEvents_Event {
        
        /// <summary>
        /// Extern events have no body; the interop runtime routes add and remove for events
        /// declared on a ComImport class.
        /// </summary>
        public virtual extern event _IDataEvents_OnLoadDataEventHandler OnLoadData;
        
        public virtual extern event _IDataEvents_OnUnLoadDataEventHandler OnUnLoadData;
        
        /// <summary>
        /// These DispIds match IDataAccess one for one.
        /// </summary>
        [DispId(0x60020000)]
        public virtual extern void LoadFile([In()] [MarshalAs(UnmanagedType.BStr)] String fileName);
        
        [DispId(0x60020001)]
        public virtual extern void LoadStream([In()] [MarshalAs(UnmanagedType.Interface)] IStream pIStream);
        
        [DispId(0x60020002)]
        public virtual extern void Unload();
        
        [DispId(0x60020003)]
        public virtual extern void SaveFile([In()] [MarshalAs(UnmanagedType.BStr)] String fileName, FileFormat format);
        
        [DispId(0x60020004)]
        public virtual extern void SaveStream([In()] [MarshalAs(UnmanagedType.Interface)] IStream pIStream, FileFormat format);
        
        [DispId(0x60020005)]
        public virtual extern int GetQuestionCount([In()] QuestionType type);
        
        [DispId(0x60020006)]
        public virtual extern int GetNarrativeCount();
        
        [DispId(0x60020007)]
        public virtual extern int GetMatchingGroupCount();
        
        [DispId(0x6002001B)]
        public virtual extern void Recalculate([In()] int hwndProgressCtrl);
        
        [DispId(0x6002001C)]
        public virtual extern void Scramble([In()] bool scrambleSections, [In()] bool scrambleQuestions, [In()] bool scrambleChoices, [In()] bool preserveGroups, [In()] int hwndProgressCtrl);
        
        [DispId(0x6002001D)]
        public virtual extern void Unscramble([In()] int hwndProgressCtrl);
    }
    
    /// <summary>
    /// Declares a COM collection of matching groups that can be indexed, counted and enumerated
    /// from .NET.
    /// </summary>
    [Guid("EAFD6C38-2957-11D8-9829-006008B066AC")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [ComImport()]
    [DefaultMember("Item")]
    public interface IMatchingGroups : System.Collections.IEnumerable {
        /// <summary>
        /// Item is the default member at DispId 0 and takes and returns VARIANTs.
        /// </summary>
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Item([In()] [MarshalAs(UnmanagedType.Struct)] object index);

        /// <summary>
        /// A read-only property at DispId 1.
        /// </summary>
        [DispId(1)]
        int count {
            [DispId(1)]
            get;
        }

        /// <summary>
        /// DispId -4 marks the restricted _NewEnum enumerator; the custom marshaler turns the COM
        /// IEnumVARIANT into an IEnumerator so foreach works.
        /// </summary>
        [TypeLibFunc(TypeLibFuncFlags.FRestricted), DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
    }
}
