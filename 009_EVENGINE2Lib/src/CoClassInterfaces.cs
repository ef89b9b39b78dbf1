namespace EVENGINE2Lib {
    using System.Runtime.InteropServices;

    // The coclass interfaces: each carries the GUID of its class's default interface and names
    // the class that New creates through COM.
    [ComImport()]
    [Guid("EAFD6C30-2957-11D8-9829-006008B066AC")]
    [CoClass(typeof(DataAccessClass))]
    public interface DataAccess : IDataAccess, _IDataEvents_Event {
    }

    [ComImport()]
    [Guid("EAFD6C35-2957-11D8-9829-006008B066AC")]
    [CoClass(typeof(NarrativeClass))]
    public interface Narrative : INarrative {
    }

    [ComImport()]
    [Guid("EAFD6C36-2957-11D8-9829-006008B066AC")]
    [CoClass(typeof(NarrativesClass))]
    public interface Narratives : INarratives {
    }

    [ComImport()]
    [Guid("EAFD6C32-2957-11D8-9829-006008B066AC")]
    [CoClass(typeof(PreferencesClass))]
    public interface Preferences : IPreferences {
    }

    [ComImport()]
    [Guid("EAFD6C33-2957-11D8-9829-006008B066AC")]
    [CoClass(typeof(QuestionClass))]
    public interface Question : IQuestion {
    }

    [ComImport()]
    [Guid("EAFD6C34-2957-11D8-9829-006008B066AC")]
    [CoClass(typeof(QuestionsClass))]
    public interface Questions : IQuestions {
    }

    // The event interfaces: the events of the dispatch sources, added and removed through the
    // event providers.
    [ComEventInterface(typeof(_IDataEvents), typeof(_IDataEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface _IDataEvents_Event {
        event _IDataEvents_OnLoadDataEventHandler OnLoadData;
        event _IDataEvents_OnUnLoadDataEventHandler OnUnLoadData;
    }

    [ComEventInterface(typeof(_IControlEvents), typeof(_IControlEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface _IControlEvents_Event {
        event _IControlEvents_OnObjectClickEventHandler OnObjectClick;
        event _IControlEvents_OnHyperlinkClickEventHandler OnHyperlinkClick;
    }
}
