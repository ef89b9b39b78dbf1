/*
 * Declares the managed view of a COM type library: dual and dispatch interfaces, creatable COM
 * classes, the enums they pass, and the structs the stream interfaces use. No declared method has
 * a managed body. InternalCall and extern hand each call to the runtime, which makes a COM call:
 * by vtable slot for the IUnknown-based stream interfaces and by DISPID for the dispatch event
 * interfaces. The collection types expose a default Item member at DISPID 0 and an enumerator at
 * DISPID -4, which a custom marshaler wraps as IEnumerator so foreach can walk them. The native
 * side matches GUIDs, member order, DISPIDs and enum numbers exactly, so none of them can be
 * changed here.
 */
namespace EVENGINE2Lib {
    /// <summary>
    /// Dual collection interface: callers can bind early through the vtable or late through
    /// IDispatch. DefaultMember("Item") lets languages with default-member syntax, and late-bound
    /// calls that invoke DISPID 0, index the collection without naming Item.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Reflection.DefaultMember("Item")]
    [System.Runtime.InteropServices.Guid("EAFD6C34-2957-11D8-9829-006008B066AC")]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable | System.Runtime.InteropServices.TypeLibTypeFlags.FDual)]
    public interface IQuestions : System.Collections.IEnumerable {
        
        /// <summary>
        /// The index travels as a VARIANT (UnmanagedType.Struct), so the native side decides which
        /// index kinds it accepts. The result also comes back as a VARIANT boxed in object, and
        /// callers must cast it to the element interface.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object Item([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object index);
        
        /// <summary>
        /// The new modifier hides IEnumerable.GetEnumerator so this declaration can carry DISPID -4
        /// and the marshaler attribute. EnumeratorToEnumVariantMarshaler turns the native
        /// IEnumVARIANT into an IEnumerator. FRestricted hides the member from type browsers, but
        /// foreach still reaches it through IEnumerable.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(-4)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FRestricted)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
    }
    
    /// <summary>
    /// IUnknown-based interface: the runtime calls its methods by vtable position, so their order
    /// must follow the native declaration. Moving a method would make calls land in the wrong slot.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.Guid("0C733A30-2A1C-11CE-ADE5-00AA0044773D")]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)]
    public interface ISequentialStream {
        
        /// <summary>
        /// cb is the byte count requested, and pcbRead receives how many bytes were actually read,
        /// which can be fewer than cb at the end of the stream.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void RemoteRead(out byte pv, [System.Runtime.InteropServices.In()] uint cb, out uint pcbRead);
        
        /// <summary>
        /// pcbWritten reports the bytes actually written, which a caller should check against cb
        /// instead of assuming a full write.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void RemoteWrite([System.Runtime.InteropServices.In()] ref byte pv, [System.Runtime.InteropServices.In()] uint cb, out uint pcbWritten);
    }
    
    /// <summary>
    /// The runtime does not lay out inherited COM interface methods on its own. This interface
    /// repeats the two ISequentialStream methods first, marked new, so its vtable begins with the
    /// same slots as the native one.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)]
    [System.Runtime.InteropServices.Guid("0000000C-0000-0000-C000-000000000046")]
    public interface IStream : ISequentialStream {
        
        /// <summary>
        /// Redeclared in the same position as in ISequentialStream so the slot numbering of every
        /// later method stays correct.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        new void RemoteRead(out byte pv, [System.Runtime.InteropServices.In()] uint cb, out uint pcbRead);
        
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        new void RemoteWrite([System.Runtime.InteropServices.In()] ref byte pv, [System.Runtime.InteropServices.In()] uint cb, out uint pcbWritten);
        
        /// <summary>
        /// dlibMove is signed so the seek pointer can move backwards. dwOrigin follows the IStream
        /// seek origins: 0 counts from the start, 1 from the current position and 2 from the end.
        /// For example, a move of -4 with origin 2 lands four bytes before the end, and the new
        /// absolute position comes back in plibNewPosition.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void RemoteSeek([System.Runtime.InteropServices.In()] _LARGE_INTEGER dlibMove, [System.Runtime.InteropServices.In()] uint dwOrigin, out _ULARGE_INTEGER plibNewPosition);
        
        /// <summary>
        /// Sets the stream size in bytes; under the IStream contract the seek pointer is not moved
        /// by this call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void SetSize([System.Runtime.InteropServices.In()] _ULARGE_INTEGER libNewSize);
        
        /// <summary>
        /// Copies up to cb bytes from this stream's seek pointer into pstm. pcbRead and pcbWritten
        /// are reported separately because a short write leaves them different.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void RemoteCopyTo([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] IStream pstm, [System.Runtime.InteropServices.In()] _ULARGE_INTEGER cb, out _ULARGE_INTEGER pcbRead, out _ULARGE_INTEGER pcbWritten);
        
        /// <summary>
        /// grfCommitFlags is a bit set of IStream commit options. It only matters for transacted
        /// streams, where Commit makes pending changes visible.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Commit([System.Runtime.InteropServices.In()] uint grfCommitFlags);
        
        /// <summary>
        /// For transacted streams, discards changes made since the last Commit.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Revert();
        
        /// <summary>
        /// dwLockType is one of the IStream lock kinds. The region is given as an offset plus byte
        /// count in unsigned 64-bit values.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void LockRegion([System.Runtime.InteropServices.In()] _ULARGE_INTEGER libOffset, [System.Runtime.InteropServices.In()] _ULARGE_INTEGER cb, [System.Runtime.InteropServices.In()] uint dwLockType);
        
        /// <summary>
        /// Must be called with the same offset, count and lock type that were passed to LockRegion,
        /// or the region stays locked.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void UnlockRegion([System.Runtime.InteropServices.In()] _ULARGE_INTEGER libOffset, [System.Runtime.InteropServices.In()] _ULARGE_INTEGER cb, [System.Runtime.InteropServices.In()] uint dwLockType);
        
        /// <summary>
        /// Fills a tagSTATSTG. grfStatFlag controls whether the callee also returns the stream name
        /// in pwcsName.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Stat(out tagSTATSTG pstatstg, [System.Runtime.InteropServices.In()] uint grfStatFlag);
        
        /// <summary>
        /// Returns a second stream over the same bytes with its own seek pointer. The clone starts
        /// at this stream's current position.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Clone([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] out IStream ppstm);
    }
    
    /// <summary>
    /// A ComImport class with ClassInterfaceType.None: constructing it creates the COM object
    /// registered under this Guid, and callers reach its members through the listed interfaces
    /// rather than a generated class interface.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.Guid("EAFD6C27-2957-11D8-9829-006008B066AC")]
    public class NarrativeClass : INarrative, Narrative {
        
        /// <summary>
        /// Dispatched at a fixed DISPID from the type library; changing the DispId would make
        /// late-bound calls miss the member.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610743815)]
        public virtual extern void _Detach();
    }
    
    /// <summary>
    /// Creatable collection class with the same Item and enumerator arrangement as IQuestions:
    /// DISPID 0 for the default member and DISPID -4 for enumeration.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.Guid("EAFD6C26-2957-11D8-9829-006008B066AC")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Reflection.DefaultMember("Item")]
    public class NarrativesClass : INarratives, Narratives, System.Collections.IEnumerable {
        
        /// <summary>
        /// Both the index and the result are VARIANTs, so the element comes back as object and
        /// needs a cast by the caller.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object Item([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object index);
        
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FRestricted)]
        [System.Runtime.InteropServices.DispId(-4)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();
    }
    
    /// <summary>
    /// Creatable COM class; its GUID is the class identity used when an instance is constructed.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.Guid("EAFD6C23-2957-11D8-9829-006008B066AC")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class PreferencesClass : IPreferences, Preferences {
        
        /// <summary>
        /// The name goes to the native side as a BSTR, and the result comes back as a plain 32-bit
        /// integer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610743814)]
        public virtual extern int StateNameToIndex([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string stateName);
    }
    
    /// <summary>
    /// Creatable question object. Its named indexed properties show up as get_ methods, because C#
    /// cannot declare a property that is both named and takes arguments.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.Guid("EAFD6C25-2957-11D8-9829-006008B066AC")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class QuestionClass : IQuestion, Question {
        
        /// <summary>
        /// Indexed property getter at DISPID 12, keyed by a FeedbackType value. The text returns as
        /// a BSTR that the marshaler turns into a managed string.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(12)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_FeedbackPreviewText([System.Runtime.InteropServices.In()] FeedbackType type);
        
        /// <summary>
        /// Indexed property getter at DISPID 18, keyed by an integer index and returning a BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(18)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_StateStandard([System.Runtime.InteropServices.In()] int stateIndex);
        
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610743847)]
        public virtual extern void Recalculate();
        
        /// <summary>
        /// The response is passed as a BSTR and a bool comes back. ScoreResponseWithPoints takes
        /// the same input but returns a double.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610743848)]
        public virtual extern bool ScoreResponse([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string studentResponse);
        
        /// <summary>
        /// Same input as ScoreResponse, with a double return instead of a bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610743849)]
        public virtual extern double ScoreResponseWithPoints([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string studentResponse);
        
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610743850)]
        public virtual extern void _Detach();
    }
    
    /// <summary>
    /// The numeric values cross the COM boundary unchanged, so renumbering a member would change
    /// what the native side receives.
    /// </summary>
    [System.Runtime.InteropServices.Guid("EAFD6C2B-2957-11D8-9829-006008B066AC")]
    public enum QuestionNumberMode {
        
        numberByType = 0,
        
        numberContinuous = 1,
    }
    
    /// <summary>
    /// Eight styles numbered 0 through 7. The native side reads the integer, not the name.
    /// </summary>
    [System.Runtime.InteropServices.Guid("EAFD6C2A-2957-11D8-9829-006008B066AC")]
    public enum QuestionNumberStyle {
        
        nstylePlain = 0,
        
        nstylePeriod = 1,
        
        nstyleParenthesis = 2,
        
        nstyleHollowCircle = 3,
        
        nstyleFilledCircle = 4,
        
        nstyleHollowBox = 5,
        
        nstyleFilledBox1 = 6,
        
        nstyleFilledBox2 = 7,
    }
    
    /// <summary>
    /// Unlike the other enums here, this one has no Guid attribute. Its numbering still has to
    /// match the native values.
    /// </summary>
    public enum QuestionType {
        
        /// <summary>
        /// -1 lies outside the 0 to 13 range of the concrete kinds, so a check for a valid single
        /// kind must treat All separately.
        /// </summary>
        All = -1,
        
        TrueFalse = 0,
        
        ModifiedTrueFalse = 1,
        
        MultipleChoice = 2,
        
        MultipleResponse = 3,
        
        Bimodal = 4,
        
        YesNo = 5,
        
        NumericResponse = 6,
        
        Completion = 7,
        
        Matching = 8,
        
        ShortAnswer = 9,
        
        Problem = 10,
        
        Essay = 11,
        
        Case = 12,
        
        Other = 13,
    }
    
    /// <summary>
    /// Same collection pattern as NarrativesClass, but over IQuestions: foreach goes through
    /// GetEnumerator at DISPID -4, and indexing goes through Item at DISPID 0.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Reflection.DefaultMember("Item")]
    [System.Runtime.InteropServices.Guid("EAFD6C24-2957-11D8-9829-006008B066AC")]
    public class QuestionsClass : IQuestions, Questions, System.Collections.IEnumerable {
        
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object Item([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object index);
        
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FRestricted)]
        [System.Runtime.InteropServices.DispId(-4)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();
    }
    
    /// <summary>
    /// Six grid kinds numbered 0 through 5 and passed to native code as plain integers.
    /// </summary>
    [System.Runtime.InteropServices.Guid("EAFD6C3D-2957-11D8-9829-006008B066AC")]
    public enum ResponseGridType {
        
        gridNone = 0,
        
        gridWholeNumber = 1,
        
        gridPercent = 2,
        
        gridDecimal = 3,
        
        gridDecimalMoney = 4,
        
        gridFractionDecimal = 5,
    }
    
    /// <summary>
    /// Two scoring choices, passed to native code as 0 and 1.
    /// </summary>
    [System.Runtime.InteropServices.Guid("EAFD6C3C-2957-11D8-9829-006008B066AC")]
    public enum ScoreMethod {
        
        scoreAllOrNothing = 0,
        
        scoreRightLessWrong = 1,
    }
    
    /// <summary>
    /// Three zoom choices, passed to native code as 0 through 2.
    /// </summary>
    [System.Runtime.InteropServices.Guid("EAFD6C2D-2957-11D8-9829-006008B066AC")]
    public enum ZoomMode {
        
        zmPercent = 0,
        
        zmPageWidthFixed = 1,
        
        zmPageWidthVariable = 2,
    }
    
    /// <summary>
    /// Windows FILETIME, split into two 32-bit halves with 4-byte packing. The 64-bit count of
    /// 100-nanosecond intervals is ((ulong)dwHighDateTime &lt;&lt; 32) | dwLowDateTime; for
    /// example, high 1 and low 0 give 4294967296. DateTime.FromFileTimeUtc accepts that combined
    /// value.
    /// </summary>
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack=4)]
    public struct _FILETIME {
        
        public uint dwLowDateTime;
        
        public uint dwHighDateTime;
    }
    
    /// <summary>
    /// Dispatch-only event interface. Calls arrive through IDispatch.Invoke keyed by DISPID, so
    /// each DispId must keep its number while member order does not matter.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.Guid("EAFD6C3A-2957-11D8-9829-006008B066AC")]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    public interface _IControlEvents {
        
        /// <summary>
        /// objectID and objectType arrive as raw integers, and doubleClick tells a double click
        /// apart from a single one.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1)]
        void OnObjectClick([System.Runtime.InteropServices.In()] int objectID, [System.Runtime.InteropServices.In()] int objectType, [System.Runtime.InteropServices.In()] bool doubleClick);

        /// <summary>
        /// The URL arrives as a BSTR, and newWindow carries the caller's request for where to open
        /// it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(2)]
        void OnHyperlinkClick([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string url, [System.Runtime.InteropServices.In()] bool newWindow);
    }
    
    /// <summary>
    /// Mirrors the parameter list of OnHyperlinkClick so a handler of this type can take the same
    /// arguments. ComVisible(false) keeps the delegate out of what COM sees.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _IControlEvents_OnHyperlinkClickEventHandler([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string url, [System.Runtime.InteropServices.In()] bool newWindow);
    
    /// <summary>
    /// Mirrors OnObjectClick's three parameters in the same order.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _IControlEvents_OnObjectClickEventHandler([System.Runtime.InteropServices.In()] int objectID, [System.Runtime.InteropServices.In()] int objectType, [System.Runtime.InteropServices.In()] bool doubleClick);
    
    /// <summary>
    /// Second dispatch event interface with two argument-free notifications at DISPIDs 1 and 2.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.Guid("EAFD6C31-2957-11D8-9829-006008B066AC")]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    public interface _IDataEvents {
        
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1)]
        void OnLoadData();
        
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(2)]
        void OnUnLoadData();
    }
    
    /// <summary>
    /// Argument-free handler shape matching OnLoadData.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _IDataEvents_OnLoadDataEventHandler();
    
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _IDataEvents_OnUnLoadDataEventHandler();
    
    /// <summary>
    /// Signed 64-bit value with 8-byte packing. IStream seeks use it so offsets can be negative.
    /// </summary>
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack=8)]
    public struct _LARGE_INTEGER {
        
        public long QuadPart;
    }
    
    /// <summary>
    /// Unsigned 64-bit value used for sizes, counts and absolute positions in IStream.
    /// </summary>
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack=8)]
    public struct _ULARGE_INTEGER {
        
        public ulong QuadPart;
    }
    
    /// <summary>
    /// Windows STATSTG returned by IStream.Stat. Field order and 8-byte packing must match the
    /// native struct for the fields to land at the right offsets.
    /// </summary>
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack=8)]
    public struct tagSTATSTG {
        
        /// <summary>
        /// Marshaled as a null-terminated UTF-16 string.
        /// </summary>
        [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)]
        public string pwcsName;
        
        /// <summary>
        /// Holds the storage-type code of the object described.
        /// </summary>
        public uint type;
        
        public _ULARGE_INTEGER cbSize;
        
        public _FILETIME mtime;
        
        public _FILETIME ctime;
        
        public _FILETIME atime;
        
        /// <summary>
        /// grfMode holds the access and sharing flags the stream was opened with; grfLocksSupported
        /// holds the bit set of lock kinds LockRegion accepts.
        /// </summary>
        public uint grfMode;
        
        public uint grfLocksSupported;
        
        /// <summary>
        /// Class identifier associated with the object.
        /// </summary>
        public System.Guid clsid;
        
        public uint grfStateBits;
        
        /// <summary>
        /// Kept so the struct's size and layout match the native one.
        /// </summary>
        public uint reserved;
    }
}
