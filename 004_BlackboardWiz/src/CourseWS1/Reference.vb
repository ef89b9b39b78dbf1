' Defines the message types that a SOAP client in the CourseWS1 namespace exchanges with a remote
' course service, plus the typed results handed back when its asynchronous calls finish.
' XmlSerializer maps each public read/write property to an XML element in the service's namespace,
' so the shape of these classes is the shape of the messages on the wire. BbAuthentication travels
' as a SOAP header beside each call. Course data moves as Course or its subtypes, built from small
' wrapper types (BbId, BbDateTime, BbBoolean, BbDecimal). Each CompletedEventArgs class takes slot
' 0 of a finished call's result array and returns it typed to the caller's handler. No class here
' holds shared or static state; each instance is an independent value holder.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CourseWS1
    
    ''' <summary>
    ''' Deriving from SoapHeader makes an instance serialize as a SOAP header element rather than as
    ''' part of the body. XmlRoot places that element in the service's namespace, and IsNullable
    ''' false means XmlSerializer writes no xsi:nil element for a Nothing instance.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS", IsNullable:=false)>  _
    Public Class BbAuthentication
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Nothing here rejects an empty or Nothing user name; whatever is assigned is serialized
        ''' as given.
        ''' </summary>
        Private bbUserField As String
        
        ''' <summary>
        ''' Stored and serialized exactly as assigned; this class neither hashes nor encodes the
        ''' value.
        ''' </summary>
        Private bbPasswordField As String
        
        ''' <summary>
        ''' Written in the same header element as bbUser and bbPassword, so all three travel
        ''' together on each call that carries this header.
        ''' </summary>
        Private bbAuthenticationTypeField As BbAuthenticationType
        
        ''' <summary>
        ''' XmlSerializer uses the property name as the element name, so the lowercase bbUser is the
        ''' exact element name on the wire; renaming any serialized property in this file changes
        ''' the XML the service receives.
        ''' </summary>
        Public Property bbUser() As String
            Get
                Return Me.bbUserField
            End Get
            Set
                Me.bbUserField = value
            End Set
        End Property
        
        Public Property bbPassword() As String
            Get
                Return Me.bbPasswordField
            End Get
            Set
                Me.bbPasswordField = value
            End Set
        End Property
        
        Public Property bbAuthenticationType() As BbAuthenticationType
            Get
                Return Me.bbAuthenticationTypeField
            End Get
            Set
                Me.bbAuthenticationTypeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Wraps a Date in a reference type so that a Course member of this type can be Nothing.
    ''' XmlSerializer leaves a Nothing reference member out of the message, so "not set" stays
    ''' distinct from a real date. A plain Date member would always be written, defaulting to
    ''' Date.MinValue when unassigned.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Public Class BbDateTime
        
        ''' <summary>
        ''' Written as an xs:dateTime string, and the Date's Kind can change how the time zone part
        ''' of that string comes out.
        ''' </summary>
        Private valueField As Date
        
        Public Property Value() As Date
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Works the same way as BbDateTime but for a flag. A Nothing BbBoolean is omitted from the
    ''' message, while a present one whose Value is False is written out explicitly, so each flag
    ''' has three states: absent, False and True.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Public Class BbBoolean
        
        ''' <summary>
        ''' Defaults to False, so a freshly created BbBoolean that is attached to a Course sends
        ''' False, not "unset".
        ''' </summary>
        Private valueField As Boolean
        
        Public Property Value() As Boolean
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Lets a numeric setting such as a limit or fee be absent from the message instead of being
    ''' sent as 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Public Class BbDecimal
        
        ''' <summary>
        ''' Decimal keeps exact base-10 digits, so a value such as 12.50 survives serialization
        ''' without the binary rounding a Double would introduce.
        ''' </summary>
        Private valueField As Decimal
        
        Public Property Value() As Decimal
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Identifies a server-side object by three parts that are serialized together. No Equals
    ''' override exists, so two BbId instances with identical parts compare unequal by reference;
    ''' compare ContainerString, DataTypeString and Key yourself when matching ids.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Public Class BbId
        
        Private containerStringField As String
        
        Private dataTypeStringField As String
        
        ''' <summary>
        ''' Defaults to 0 when unset. Being an Integer rather than a wrapper, it is always written
        ''' whenever the BbId itself is present.
        ''' </summary>
        Private keyField As Integer
        
        Public Property ContainerString() As String
            Get
                Return Me.containerStringField
            End Get
            Set
                Me.containerStringField = value
            End Set
        End Property
        
        Public Property DataTypeString() As String
            Get
                Return Me.dataTypeStringField
            End Get
            Set
                Me.dataTypeStringField = value
            End Set
        End Property
        
        Public Property Key() As Integer
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Each XmlInclude registers a subclass with XmlSerializer, so a member or return value typed
    ''' as BbObject can carry an xsi:type attribute and be read back as Classification, Course or
    ''' AdminCourse. A new subclass not listed here cannot pass through a BbObject-typed member; the
    ''' serializer raises an error for an unexpected type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Classification)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Course)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AdminCourse))>  _
    Public MustInherit Class BbObject
        
        ''' <summary>
        ''' Inherited by every subclass, and XmlSerializer writes base-class members before derived
        ''' ones, so the Id element comes first in each Classification, Course and AdminCourse.
        ''' </summary>
        Private idField As BbId
        
        Public Property Id() As BbId
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' A BbObject subtype that a Course can reference in two ways: as a whole object through
    ''' Course.Classification, or by key through Course.ClassificationId.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Public Class Classification
        Inherits BbObject
        
        Private batchUidField As String
        
        Private dataSourceIdField As BbId
        
        ''' <summary>
        ''' Typed as a BbId, not as a Classification, so serializing one classification writes only
        ''' the parent's identifier and never nests the parent object itself.
        ''' </summary>
        Private parentIdField As BbId
        
        Private titleField As String
        
        Public Property BatchUid() As String
            Get
                Return Me.batchUidField
            End Get
            Set
                Me.batchUidField = value
            End Set
        End Property
        
        Public Property DataSourceId() As BbId
            Get
                Return Me.dataSourceIdField
            End Get
            Set
                Me.dataSourceIdField = value
            End Set
        End Property
        
        Public Property ParentId() As BbId
            Get
                Return Me.parentIdField
            End Get
            Set
                Me.parentIdField = value
            End Set
        End Property
        
        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The XmlInclude for AdminCourse lets any Course-typed value, including the Result of the
    ''' event-args classes below, arrive as an AdminCourse at run time. Callers that need to tell
    ''' them apart can test TypeOf ... Is AdminCourse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AdminCourse))>  _
    Public Class Course
        Inherits BbObject
        
        ''' <summary>
        ''' The optional numeric settings are BbDecimal rather than Decimal, so an unset limit is
        ''' left out of the message instead of being sent as 0.
        ''' </summary>
        Private absoluteLimitField As BbDecimal
        
        ''' <summary>
        ''' Each flag is a BbBoolean, so a Course built by the caller sends only the flags it
        ''' explicitly assigned.
        ''' </summary>
        Private allowGuestsField As BbBoolean
        
        Private allowObserversField As BbBoolean
        
        Private bannerImageFileField As String
        
        Private batchUidField As String
        
        Private buttonStyleField As ButtonStyle
        
        Private buttonStyleIdField As BbId
        
        Private cartridgeIdField As BbId
        
        ''' <summary>
        ''' Object members and BbId members appear in pairs here (ButtonStyle with ButtonStyleId,
        ''' Classification with ClassificationId). Each setter stores its own field independently,
        ''' so assigning one member of a pair never updates the other, and both are serialized if
        ''' both are set.
        ''' </summary>
        Private classificationField As Classification
        
        Private classificationIdField As BbId
        
        ''' <summary>
        ''' A plain String that is separate from the Id inherited from BbObject; both are
        ''' serialized, and this class never derives one from the other.
        ''' </summary>
        Private courseIdField As String
        
        Private dataSourceIdField As BbId
        
        Private descriptionField As String
        
        Private courseDurationField As CourseDuration
        
        ''' <summary>
        ''' StartDate and EndDate are independent BbDateTime objects, and nothing here checks their
        ''' order; the same holds for the enrollment start and end dates.
        ''' </summary>
        Private endDateField As BbDateTime
        
        Private enrollmentAccessCodeField As String
        
        Private enrollmentEndDateField As BbDateTime
        
        Private enrollmentStartDateField As BbDateTime
        
        Private enrollmentTypeField As CourseEnrollmentType
        
        Private feeField As BbDecimal
        
        Private hasDescriptionPageField As BbBoolean
        
        Private institutionNameField As String
        
        Private isAvailableField As BbBoolean
        
        Private isLockedOutField As BbBoolean
        
        Private isNavCollapsableField As BbBoolean
        
        Private navColorBgField As String
        
        ''' <summary>
        ''' Both navigation colors are plain strings written as given; no format is enforced by this
        ''' class.
        ''' </summary>
        Private navColorFgField As String
        
        Private navigationStyleField As NavigationStyle
        
        Private numberOfDaysOfUseField As BbDecimal
        
        Private coursePaceField As CoursePace
        
        Private courseServiceLevelField As CourseServiceLevel
        
        Private showInCatalogField As BbBoolean
        
        Private softLimitField As BbDecimal
        
        Private startDateField As BbDateTime
        
        Private titleField As String
        
        Private uploadLimitField As BbDecimal
        
        Private allowEmailEnrollRequestsField As BbBoolean
        
        ''' <summary>
        ''' The getter returns the stored wrapper object itself. Changing its Value therefore
        ''' changes this Course without calling the setter, and two Courses sharing one BbDecimal
        ''' instance both see the change.
        ''' </summary>
        Public Property AbsoluteLimit() As BbDecimal
            Get
                Return Me.absoluteLimitField
            End Get
            Set
                Me.absoluteLimitField = value
            End Set
        End Property
        
        Public Property AllowGuests() As BbBoolean
            Get
                Return Me.allowGuestsField
            End Get
            Set
                Me.allowGuestsField = value
            End Set
        End Property
        
        Public Property AllowObservers() As BbBoolean
            Get
                Return Me.allowObserversField
            End Get
            Set
                Me.allowObserversField = value
            End Set
        End Property
        
        Public Property BannerImageFile() As String
            Get
                Return Me.bannerImageFileField
            End Get
            Set
                Me.bannerImageFileField = value
            End Set
        End Property
        
        Public Property BatchUid() As String
            Get
                Return Me.batchUidField
            End Get
            Set
                Me.batchUidField = value
            End Set
        End Property
        
        Public Property ButtonStyle() As ButtonStyle
            Get
                Return Me.buttonStyleField
            End Get
            Set
                Me.buttonStyleField = value
            End Set
        End Property
        
        Public Property ButtonStyleId() As BbId
            Get
                Return Me.buttonStyleIdField
            End Get
            Set
                Me.buttonStyleIdField = value
            End Set
        End Property
        
        Public Property CartridgeId() As BbId
            Get
                Return Me.cartridgeIdField
            End Get
            Set
                Me.cartridgeIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The nested Classification is serialized in full inside the Course element, including its
        ''' own Id and ParentId.
        ''' </summary>
        Public Property Classification() As Classification
            Get
                Return Me.classificationField
            End Get
            Set
                Me.classificationField = value
            End Set
        End Property
        
        Public Property ClassificationId() As BbId
            Get
                Return Me.classificationIdField
            End Get
            Set
                Me.classificationIdField = value
            End Set
        End Property
        
        Public Property CourseId() As String
            Get
                Return Me.courseIdField
            End Get
            Set
                Me.courseIdField = value
            End Set
        End Property
        
        Public Property DataSourceId() As BbId
            Get
                Return Me.dataSourceIdField
            End Get
            Set
                Me.dataSourceIdField = value
            End Set
        End Property
        
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        Public Property CourseDuration() As CourseDuration
            Get
                Return Me.courseDurationField
            End Get
            Set
                Me.courseDurationField = value
            End Set
        End Property
        
        Public Property EndDate() As BbDateTime
            Get
                Return Me.endDateField
            End Get
            Set
                Me.endDateField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Held and serialized like any other string member of the course, with no transformation.
        ''' </summary>
        Public Property EnrollmentAccessCode() As String
            Get
                Return Me.enrollmentAccessCodeField
            End Get
            Set
                Me.enrollmentAccessCodeField = value
            End Set
        End Property
        
        Public Property EnrollmentEndDate() As BbDateTime
            Get
                Return Me.enrollmentEndDateField
            End Get
            Set
                Me.enrollmentEndDateField = value
            End Set
        End Property
        
        Public Property EnrollmentStartDate() As BbDateTime
            Get
                Return Me.enrollmentStartDateField
            End Get
            Set
                Me.enrollmentStartDateField = value
            End Set
        End Property
        
        Public Property EnrollmentType() As CourseEnrollmentType
            Get
                Return Me.enrollmentTypeField
            End Get
            Set
                Me.enrollmentTypeField = value
            End Set
        End Property
        
        Public Property Fee() As BbDecimal
            Get
                Return Me.feeField
            End Get
            Set
                Me.feeField = value
            End Set
        End Property
        
        Public Property HasDescriptionPage() As BbBoolean
            Get
                Return Me.hasDescriptionPageField
            End Get
            Set
                Me.hasDescriptionPageField = value
            End Set
        End Property
        
        Public Property InstitutionName() As String
            Get
                Return Me.institutionNameField
            End Get
            Set
                Me.institutionNameField = value
            End Set
        End Property
        
        Public Property IsAvailable() As BbBoolean
            Get
                Return Me.isAvailableField
            End Get
            Set
                Me.isAvailableField = value
            End Set
        End Property
        
        Public Property IsLockedOut() As BbBoolean
            Get
                Return Me.isLockedOutField
            End Get
            Set
                Me.isLockedOutField = value
            End Set
        End Property
        
        Public Property IsNavCollapsable() As BbBoolean
            Get
                Return Me.isNavCollapsableField
            End Get
            Set
                Me.isNavCollapsableField = value
            End Set
        End Property
        
        Public Property NavColorBg() As String
            Get
                Return Me.navColorBgField
            End Get
            Set
                Me.navColorBgField = value
            End Set
        End Property
        
        Public Property NavColorFg() As String
            Get
                Return Me.navColorFgField
            End Get
            Set
                Me.navColorFgField = value
            End Set
        End Property
        
        Public Property NavigationStyle() As NavigationStyle
            Get
                Return Me.navigationStyleField
            End Get
            Set
                Me.navigationStyleField = value
            End Set
        End Property
        
        Public Property NumberOfDaysOfUse() As BbDecimal
            Get
                Return Me.numberOfDaysOfUseField
            End Get
            Set
                Me.numberOfDaysOfUseField = value
            End Set
        End Property
        
        Public Property CoursePace() As CoursePace
            Get
                Return Me.coursePaceField
            End Get
            Set
                Me.coursePaceField = value
            End Set
        End Property
        
        Public Property CourseServiceLevel() As CourseServiceLevel
            Get
                Return Me.courseServiceLevelField
            End Get
            Set
                Me.courseServiceLevelField = value
            End Set
        End Property
        
        Public Property ShowInCatalog() As BbBoolean
            Get
                Return Me.showInCatalogField
            End Get
            Set
                Me.showInCatalogField = value
            End Set
        End Property
        
        Public Property SoftLimit() As BbDecimal
            Get
                Return Me.softLimitField
            End Get
            Set
                Me.softLimitField = value
            End Set
        End Property
        
        Public Property StartDate() As BbDateTime
            Get
                Return Me.startDateField
            End Get
            Set
                Me.startDateField = value
            End Set
        End Property
        
        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property
        
        Public Property UploadLimit() As BbDecimal
            Get
                Return Me.uploadLimitField
            End Get
            Set
                Me.uploadLimitField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlSerializer takes element order from the member order that reflection reports, which
        ''' in practice follows declaration order. This member is therefore written last, and moving
        ''' declarations can change the element order in the message.
        ''' </summary>
        Public Property AllowEmailEnrollRequests() As BbBoolean
            Get
                Return Me.allowEmailEnrollRequestsField
            End Get
            Set
                Me.allowEmailEnrollRequestsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Adds no members, so its XML body is identical to a Course; only the xsi:type attribute
    ''' distinguishes the two on the wire.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Public Class AdminCourse
        Inherits Course
    End Class
    
    ''' <summary>
    ''' Carries the outcome of an asynchronous call to the caller's completed handler. Error,
    ''' cancellation and user state go to the AsyncCompletedEventArgs base class, while the raw
    ''' result array is kept here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LoadByIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds whatever array the calling code supplied; only index 0 is read as the return
        ''' value, and any further slots are ignored.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Declared Friend, so only code in the same assembly can create these objects. The array
        ''' reference is stored as passed in.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Provides a typed accessor over the untyped results array. Every event-args class here
        ''' follows this same pattern and differs only in the Result type.
        ''' </summary>
        Public ReadOnly Property Result() As Course
            Get
                ' RaiseExceptionIfNecessary throws a TargetInvocationException wrapping Error when
                ' the call failed, and an InvalidOperationException when it was cancelled. Reading
                ' Result in either case throws instead of returning Nothing, so check e.Error and
                ' e.Cancelled first.
                Me.RaiseExceptionIfNecessary
                ' CType on a Nothing slot yields Nothing, while a slot holding a non-Course object
                ' raises InvalidCastException. An AdminCourse passes the cast because it derives
                ' from Course.
                Return CType(Me.results(0),Course)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Has the same shape as LoadByIdCompletedEventArgs. Its Result is also typed Course, so an
    ''' organization reaches the handler as a Course instance rather than as a type of its own.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LoadOrgByIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Passes exception, cancelled and userState straight to the base constructor, which
        ''' exposes them as Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Course
            Get
                ' The guard runs before the cast on every read, so a failed or cancelled result
                ' throws each time Result is accessed, not only the first time.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Course)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Holds the result of looking up a course by an external key rather than by BbId; the returned
    ''' value is still a single Course.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LoadByExternalCourseKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Course
            Get
                ' Throws before the index for a failed or cancelled call, so results(0) is reached
                ' only when Error is Nothing and Cancelled is False.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Course)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Holds the organization counterpart of the external-key lookup, again delivering a single
    ''' Course.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LoadByExternalOrgKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Course
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Course)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Its Result is typed Course, the same as the load results, so save and load handlers can
    ''' share code that reads a Course.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SaveCourseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Course
            Get
                ' A failed save surfaces here as an exception on reading Result, not as a Nothing
                ' course.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Course)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Holds the result of the organization save, which also returns a Course-typed value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SaveOrgCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Course
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Course)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Unlike the single-course results, Result here is an array of Course. A Nothing slot yields
    ''' Nothing rather than an empty array, so a handler should test for Nothing before looping.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LoadByCourseTemplateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Course()
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast targets Course(), so through array covariance an array whose runtime
                ' element type is a Course subclass, such as AdminCourse(), also passes.
                Return CType(Me.results(0),Course())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Holds the organization template lookup result, which returns an array of Course in the same
    ''' way as LoadByCourseTemplateCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LoadByOrganizationTemplateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Course()
            Get
                Me.RaiseExceptionIfNecessary
                ' Casting a Nothing slot here yields a Nothing array, so a handler must test for
                ' Nothing before reading Length.
                Return CType(Me.results(0),Course())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Returns a String rather than a Course. The text is passed through exactly as received, since
    ''' no conversion or validation happens in this class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetMD5HashCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' CType to String on a Nothing slot yields Nothing, not an empty string, so test
                ' with String.IsNullOrEmpty when either outcome is possible.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
