' Defines the data objects exchanged with a course-membership SOAP web service, plus the argument
' objects passed to its asynchronous completion events. XmlSerializer maps each class to an XML
' type in the service's namespace, and the XmlInclude attributes let a value declared as the
' abstract BbObject or UserInfo be written and read as its concrete subtype. BbObject carries the
' shared Id, UserInfo adds contact strings, User adds account data, and CourseMembership and its
' subclass Membership describe a user's enrollment in a course. Each completed-event-args class
' keeps the result array from an asynchronous call and unwraps its first element only after
' checking for failure or cancellation. Option Strict Off allows implicit narrowing and late
' binding anywhere in the file, although the casts in the Result properties are written out with
' CType.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CourseMembershipWS1
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Partial Public Class BbId
        
        ''' <summary>
        ''' SerializableAttribute makes runtime serialization copy these private fields by name,
        ''' while XmlSerializer reads and writes the public properties, so renaming a field affects
        ''' only the former and renaming a property changes the XML element name.
        ''' </summary>
        Private containerStringField As String
        
        ''' <summary>
        ''' Together with ContainerString and Key, this forms the identifier that every BbObject
        ''' carries through Id, and that CourseMembership and User also use for CourseId, UserId and
        ''' DataSourceId.
        ''' </summary>
        Private dataTypeStringField As String
        
        ''' <summary>
        ''' An Integer is a value type, so unlike the two strings it is always written to the XML,
        ''' even on a BbId whose Key was never assigned.
        ''' </summary>
        Private keyField As Integer
        
        '''<remarks/>
        Public Property ContainerString() As String
            Get
                ' No property in this file checks, trims or defaults its value, so a string never
                ' set stays Nothing, and XmlSerializer then leaves that element out of the output
                ' rather than writing an empty one.
                Return Me.containerStringField
            End Get
            Set
                Me.containerStringField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DataTypeString() As String
            Get
                Return Me.dataTypeStringField
            End Get
            Set
                Me.dataTypeStringField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Key() As Integer
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CourseMembership)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UserInfo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(User)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Membership)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Partial Public MustInherit Class BbObject
        
        ''' <summary>
        ''' Gives every type named in the XmlInclude list a shared identity. Because the class is
        ''' MustInherit, the serializer can only create those subtypes, and an incoming element is
        ''' matched to one of them by its xsi:type. A new subtype without its own XmlInclude entry
        ''' here cannot be serialized where BbObject is the declared type.
        ''' </summary>
        Private idField As BbId
        
        '''<remarks/>
        Public Property Id() As BbId
            Get
                Return Me.idField
            End Get
            Set
                ' Stores the reference it is given, so one BbId instance assigned to several
                ' objects is shared, and editing its Key through one of them shows up in all of
                ' them.
                Me.idField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(User)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Partial Public MustInherit Class UserInfo
        Inherits BbObject
        
        ''' <summary>
        ''' UserInfo's own XmlInclude names only User, and the class is MustInherit, so these
        ''' contact fields reach the wire only as part of a User.
        ''' </summary>
        Private businessFaxField As String
        
        Private businessPhone1Field As String
        
        Private businessPhone2Field As String
        
        Private cityField As String
        
        Private companyField As String
        
        Private countryField As String
        
        Private departmentField As String
        
        Private emailAddressField As String
        
        Private familyNameField As String
        
        Private givenNameField As String
        
        Private homeFaxField As String
        
        Private homePhone1Field As String
        
        Private homePhone2Field As String
        
        Private jobTitleField As String
        
        Private middleNameField As String
        
        Private mobilePhoneField As String
        
        Private stateField As String
        
        Private street1Field As String
        
        Private street2Field As String
        
        Private titleField As String
        
        Private webPageField As String
        
        ''' <summary>
        ''' XmlSerializer writes base-class members before derived ones and, with no Order given,
        ''' follows declaration order. A User element therefore starts with Id, then these UserInfo
        ''' elements from BusinessFax to ZipCode, then User's own members.
        ''' </summary>
        Private zipCodeField As String
        
        '''<remarks/>
        Public Property BusinessFax() As String
            Get
                Return Me.businessFaxField
            End Get
            Set
                Me.businessFaxField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property BusinessPhone1() As String
            Get
                Return Me.businessPhone1Field
            End Get
            Set
                Me.businessPhone1Field = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property BusinessPhone2() As String
            Get
                Return Me.businessPhone2Field
            End Get
            Set
                Me.businessPhone2Field = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property City() As String
            Get
                Return Me.cityField
            End Get
            Set
                Me.cityField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Company() As String
            Get
                Return Me.companyField
            End Get
            Set
                Me.companyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Country() As String
            Get
                Return Me.countryField
            End Get
            Set
                Me.countryField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Department() As String
            Get
                Return Me.departmentField
            End Get
            Set
                Me.departmentField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EmailAddress() As String
            Get
                Return Me.emailAddressField
            End Get
            Set
                Me.emailAddressField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FamilyName() As String
            Get
                Return Me.familyNameField
            End Get
            Set
                Me.familyNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property GivenName() As String
            Get
                Return Me.givenNameField
            End Get
            Set
                Me.givenNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property HomeFax() As String
            Get
                Return Me.homeFaxField
            End Get
            Set
                Me.homeFaxField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property HomePhone1() As String
            Get
                Return Me.homePhone1Field
            End Get
            Set
                Me.homePhone1Field = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property HomePhone2() As String
            Get
                Return Me.homePhone2Field
            End Get
            Set
                Me.homePhone2Field = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property JobTitle() As String
            Get
                Return Me.jobTitleField
            End Get
            Set
                Me.jobTitleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MiddleName() As String
            Get
                Return Me.middleNameField
            End Get
            Set
                Me.middleNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MobilePhone() As String
            Get
                Return Me.mobilePhoneField
            End Get
            Set
                Me.mobilePhoneField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property State() As String
            Get
                Return Me.stateField
            End Get
            Set
                Me.stateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Street1() As String
            Get
                Return Me.street1Field
            End Get
            Set
                Me.street1Field = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Street2() As String
            Get
                Return Me.street2Field
            End Get
            Set
                Me.street2Field = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property WebPage() As String
            Get
                Return Me.webPageField
            End Get
            Set
                Me.webPageField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ZipCode() As String
            Get
                Return Me.zipCodeField
            End Get
            Set
                Me.zipCodeField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Partial Public Class User
        Inherits UserInfo
        
        ''' <summary>
        ''' User's members come after every inherited UserInfo and BbObject element in the
        ''' serialized form, so inserting a property in either base class shifts where User's
        ''' elements appear.
        ''' </summary>
        Private batchUidField As String
        
        ''' <summary>
        ''' Typed as BbDateTime rather than System.DateTime, so its XML form is whatever that type
        ''' defines. The property passes the object through unchanged.
        ''' </summary>
        Private birthDateField As BbDateTime
        
        ''' <summary>
        ''' This is a separate BbId from the inherited Id. Setting one never affects the other,
        ''' unless the same BbId instance is assigned to both.
        ''' </summary>
        Private dataSourceIdField As BbId
        
        Private educationLevelField As UserEducationLevel
        
        Private genderField As UserGender
        
        Private institutionalRoleField As UserInstRole
        
        Private isAvailableField As BbBoolean
        
        Private isInfoPublicField As BbBoolean
        
        ''' <summary>
        ''' Stored and serialized exactly as assigned. No member here hashes or masks it, so
        ''' whatever string the caller sets is what appears in the outgoing XML.
        ''' </summary>
        Private passwordField As String
        
        Private settingsField As String
        
        Private showAddContactInfoField As BbBoolean
        
        Private showAddressInfoField As BbBoolean
        
        Private showEmailInfoField As BbBoolean
        
        Private showWorkInfoField As BbBoolean
        
        Private studentIdField As String
        
        Private systemRoleField As UserSystemRole
        
        ''' <summary>
        ''' The last User member, so its element closes the User content when serialized.
        ''' </summary>
        Private userNameField As String
        
        '''<remarks/>
        Public Property BatchUid() As String
            Get
                Return Me.batchUidField
            End Get
            Set
                Me.batchUidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property BirthDate() As BbDateTime
            Get
                Return Me.birthDateField
            End Get
            Set
                Me.birthDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DataSourceId() As BbId
            Get
                Return Me.dataSourceIdField
            End Get
            Set
                Me.dataSourceIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EducationLevel() As UserEducationLevel
            Get
                Return Me.educationLevelField
            End Get
            Set
                Me.educationLevelField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Gender() As UserGender
            Get
                Return Me.genderField
            End Get
            Set
                Me.genderField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property InstitutionalRole() As UserInstRole
            Get
                Return Me.institutionalRoleField
            End Get
            Set
                Me.institutionalRoleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsAvailable() As BbBoolean
            Get
                Return Me.isAvailableField
            End Get
            Set
                Me.isAvailableField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsInfoPublic() As BbBoolean
            Get
                Return Me.isInfoPublicField
            End Get
            Set
                Me.isInfoPublicField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Settings() As String
            Get
                Return Me.settingsField
            End Get
            Set
                Me.settingsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ShowAddContactInfo() As BbBoolean
            Get
                Return Me.showAddContactInfoField
            End Get
            Set
                Me.showAddContactInfoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ShowAddressInfo() As BbBoolean
            Get
                Return Me.showAddressInfoField
            End Get
            Set
                Me.showAddressInfoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ShowEmailInfo() As BbBoolean
            Get
                Return Me.showEmailInfoField
            End Get
            Set
                Me.showEmailInfoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ShowWorkInfo() As BbBoolean
            Get
                Return Me.showWorkInfoField
            End Get
            Set
                Me.showWorkInfoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property StudentId() As String
            Get
                Return Me.studentIdField
            End Get
            Set
                Me.studentIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SystemRole() As UserSystemRole
            Get
                Return Me.systemRoleField
            End Get
            Set
                Me.systemRoleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property UserName() As String
            Get
                Return Me.userNameField
            End Get
            Set
                Me.userNameField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Membership))>  _
    Partial Public Class CourseMembership
        Inherits BbObject
        
        ''' <summary>
        ''' CourseMembership is listed in BbObject's XmlInclude and lists Membership in its own, so
        ''' a Membership may appear wherever a CourseMembership or BbObject is declared. The
        ''' serializer marks it with xsi:type so it can be told apart on reading.
        ''' </summary>
        Private courseIdField As BbId
        
        Private dataSourceIdField As BbId
        
        Private enrollmentDateField As BbDateTime
        
        ''' <summary>
        ''' The setter keeps the caller's array itself, not a copy, so later edits to that array
        ''' show up here. XmlSerializer writes a wrapper element with one child per item and omits
        ''' the wrapper when the array is Nothing.
        ''' </summary>
        Private favoriteLinksField() As BbLink
        
        Private hasCartridgeAccessField As BbBoolean
        
        Private imageFileField As BbFile
        
        Private introductionField As String
        
        ''' <summary>
        ''' Named Available, without the Is prefix used by User.IsAvailable. The property name
        ''' becomes the XML element name, so renaming either one changes the wire format.
        ''' </summary>
        Private availableField As BbBoolean
        
        Private link1NameField As String
        
        Private link1UrlField As String
        
        Private link1DescriptionField As String
        
        Private link2NameField As String
        
        Private link2UrlField As String
        
        Private link2DescriptionField As String
        
        ''' <summary>
        ''' Links 1 and 2 declare Name, Url, Description in that order, but link 3 declares
        ''' Description before Url. Since XmlSerializer follows declaration order, the link 3
        ''' elements go out in that order, and moving these properties would change the XML sequence
        ''' the service receives.
        ''' </summary>
        Private link3NameField As String
        
        Private link3DescriptionField As String
        
        Private link3UrlField As String
        
        Private notesField As String
        
        Private personalInfoField As String
        
        Private roleField As CourseMembershipRole
        
        ''' <summary>
        ''' The User object and the UserId BbId are independent fields. Nothing here keeps UserId
        ''' and User.Id in step, so a caller sending both must set them to match.
        ''' </summary>
        Private userField As User
        
        Private userIdField As BbId
        
        '''<remarks/>
        Public Property CourseId() As BbId
            Get
                Return Me.courseIdField
            End Get
            Set
                Me.courseIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DataSourceId() As BbId
            Get
                Return Me.dataSourceIdField
            End Get
            Set
                Me.dataSourceIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EnrollmentDate() As BbDateTime
            Get
                Return Me.enrollmentDateField
            End Get
            Set
                Me.enrollmentDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FavoriteLinks() As BbLink()
            Get
                Return Me.favoriteLinksField
            End Get
            Set
                Me.favoriteLinksField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property HasCartridgeAccess() As BbBoolean
            Get
                Return Me.hasCartridgeAccessField
            End Get
            Set
                Me.hasCartridgeAccessField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ImageFile() As BbFile
            Get
                Return Me.imageFileField
            End Get
            Set
                Me.imageFileField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Introduction() As String
            Get
                Return Me.introductionField
            End Get
            Set
                Me.introductionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Available() As BbBoolean
            Get
                Return Me.availableField
            End Get
            Set
                Me.availableField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Link1Name() As String
            Get
                Return Me.link1NameField
            End Get
            Set
                Me.link1NameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Link1Url() As String
            Get
                Return Me.link1UrlField
            End Get
            Set
                Me.link1UrlField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Link1Description() As String
            Get
                Return Me.link1DescriptionField
            End Get
            Set
                Me.link1DescriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Link2Name() As String
            Get
                Return Me.link2NameField
            End Get
            Set
                Me.link2NameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Link2Url() As String
            Get
                Return Me.link2UrlField
            End Get
            Set
                Me.link2UrlField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Link2Description() As String
            Get
                Return Me.link2DescriptionField
            End Get
            Set
                Me.link2DescriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Link3Name() As String
            Get
                Return Me.link3NameField
            End Get
            Set
                Me.link3NameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Link3Description() As String
            Get
                Return Me.link3DescriptionField
            End Get
            Set
                Me.link3DescriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Link3Url() As String
            Get
                Return Me.link3UrlField
            End Get
            Set
                Me.link3UrlField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Notes() As String
            Get
                Return Me.notesField
            End Get
            Set
                Me.notesField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PersonalInfo() As String
            Get
                Return Me.personalInfoField
            End Get
            Set
                Me.personalInfoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Role() As CourseMembershipRole
            Get
                Return Me.roleField
            End Get
            Set
                Me.roleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property User() As User
            Get
                Return Me.userField
            End Get
            Set
                Me.userField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property UserId() As BbId
            Get
                Return Me.userIdField
            End Get
            Set
                Me.userIdField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Partial Public Class Membership
        Inherits CourseMembership
        
        ''' <summary>
        ''' Adds two batch-uid strings, written after all inherited BbObject and CourseMembership
        ''' elements. A Membership therefore serializes as a CourseMembership with two extra
        ''' trailing elements.
        ''' </summary>
        Private courseBatchUidField As String
        
        ''' <summary>
        ''' As with CourseBatchUid, the value is kept as a plain string, not a BbId, so it is not
        ''' tied to CourseId or UserId on the base class.
        ''' </summary>
        Private userBatchUidField As String
        
        '''<remarks/>
        Public Property CourseBatchUid() As String
            Get
                Return Me.courseBatchUidField
            End Get
            Set
                Me.courseBatchUidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property UserBatchUid() As String
            Get
                Return Me.userBatchUidField
            End Get
            Set
                Me.userBatchUidField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class LoadByExternalCourseUserKeysCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the object array handed to the constructor. Its first element carries the service
        ''' call's return value, and the reference is kept as given, not copied.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Declared Friend, so only code in this assembly can construct one. The last three
        ''' arguments go to AsyncCompletedEventArgs, which exposes them as Error, Cancelled and
        ''' UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CourseMembership
            Get
                ' Throws before the array is read. If Error is set, it raises a
                ' TargetInvocationException whose InnerException is that error; if Cancelled is
                ' True, it raises an InvalidOperationException. So a failed call whose results
                ' array is Nothing never reaches the indexing below.
                Me.RaiseExceptionIfNecessary
                ' CType on the Object in slot zero: a CourseMembership or a subtype such as
                ' Membership passes, Nothing stays Nothing, and any other type throws
                ' InvalidCastException. For example, results holding one Membership returns that
                ' Membership typed as CourseMembership.
                Return CType(Me.results(0),CourseMembership)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class SaveCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Filled once by the constructor and never replaced, so every read of Result sees the same
        ''' slot-zero value.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The checks in Result run on every read, so a handler may read Result more than once,
            ' and each read on a failed call throws again.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CourseMembership
            Get
                ' A handler should test Error or Cancelled before reading Result, or be ready to
                ' catch. On failure this property throws instead of returning Nothing.
                Me.RaiseExceptionIfNecessary
                ' Typed as a single CourseMembership, like LoadByExternalCourseUserKeys, whereas
                ' LoadByTemplate returns an array. A Membership in slot zero still passes this
                ' cast.
                Return CType(Me.results(0),CourseMembership)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class LoadByTemplateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same layout as the other completed-event-args classes; only the cast in Result differs,
        ''' because this call's first result is an array.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CourseMembership()
            Get
                ' An error or cancellation throws here, before slot zero is checked, so an empty
                ' or missing array is never touched in those cases.
                Me.RaiseExceptionIfNecessary
                ' The cast applies to the array object in slot zero, not to each element. A
                ' CourseMembership() passes, and by array covariance so does a Membership().
                ' Nothing returns Nothing, so a handler must check for Nothing before looping over
                ' the result.
                Return CType(Me.results(0),CourseMembership())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetMD5HashCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Like the other results arrays, it is stored without copying and read only through
        ''' Result.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Only the reference is stored, so the caller that built the array must not reuse it
            ' for another call's results.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Raises the stored error or a cancellation exception before any conversion, so a
                ' failed call never yields a partial string.
                Me.RaiseExceptionIfNecessary
                ' CType from Object to String goes through the Visual Basic runtime conversion. A
                ' String passes unchanged, Nothing gives Nothing, and a boxed number comes back as
                ' its text rather than throwing InvalidCastException.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
 
End Namespace
