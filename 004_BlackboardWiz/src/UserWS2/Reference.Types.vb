Option Strict Off
Option Explicit On

Imports System.Xml.Serialization

' The rest of the generated proxy of this service: the Completed event delegates, the enums and
' the classes its methods take and return.
Namespace UserWS2

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub LoadByIdCompletedEventHandler(ByVal sender As Object, ByVal e As LoadByIdCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub LoadByExternalUserKeyCompletedEventHandler(ByVal sender As Object, ByVal e As LoadByExternalUserKeyCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub ChangeExternalUserKeyCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub DeleteByIdCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub SaveCompletedEventHandler(ByVal sender As Object, ByVal e As SaveCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub LoadAllUsersCompletedEventHandler(ByVal sender As Object, ByVal e As LoadAllUsersCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub LoadUsersByTemplateCompletedEventHandler(ByVal sender As Object, ByVal e As LoadUsersByTemplateCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub GetMD5HashCompletedEventHandler(ByVal sender As Object, ByVal e As GetMD5HashCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/BBWS")>  _
    Public Enum BbAuthenticationType

        '''<remarks/>
        BbAuthentication
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/BBWS")>  _
    Public Enum UserEducationLevel

        '''<remarks/>
        Unknown
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/BBWS")>  _
    Public Enum UserGender

        '''<remarks/>
        Unknown
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/BBWS")>  _
    Public Enum UserInstRole

        '''<remarks/>
        Student

        '''<remarks/>
        Faculty
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/BBWS")>  _
    Public Enum UserSystemRole

        '''<remarks/>
        None
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UserInfo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(User)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/BBWS")>  _
    Public MustInherit Class Person
        Inherits BbObject
    End Class
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(User)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/BBWS")>  _
    Public MustInherit Class UserInfo
        Inherits Person
        
        ''' <summary>
        ''' UserInfo is MustInherit and lists only User in XmlInclude, so a value declared as
        ''' UserInfo can only be read back as a User. Every member here is a String that defaults to
        ''' Nothing, and XmlSerializer leaves a Nothing string out of the XML rather than writing an
        ''' empty element.
        ''' </summary>
        Private businessFaxField As String
        
        ''' <summary>
        ''' BusinessPhone1 and BusinessPhone2 are two separate slots. Nothing in this class moves a
        ''' number from the second slot into an empty first one, so a reader has to check both.
        ''' </summary>
        Private businessPhone1Field As String
        
        Private businessPhone2Field As String
        
        ''' <summary>
        ''' City, State, Country, Street1, Street2 and ZipCode are separate free-text strings. No
        ''' member joins them into one address or checks their format, so each one goes into the XML
        ''' exactly as assigned.
        ''' </summary>
        Private cityField As String
        
        Private companyField As String
        
        Private countryField As String
        
        ''' <summary>
        ''' Department and Company are kept apart. Setting one never fills or changes the other.
        ''' </summary>
        Private departmentField As String
        
        ''' <summary>
        ''' No check runs on the email address here. An empty string is written as an empty element,
        ''' while Nothing leaves the element out of the XML.
        ''' </summary>
        Private emailAddressField As String
        
        ''' <summary>
        ''' FamilyName, GivenName and MiddleName are stored apart. A caller that needs a full name
        ''' has to join them itself, and any of the three may be Nothing after a load.
        ''' </summary>
        Private familyNameField As String
        
        Private givenNameField As String
        
        Private homeFaxField As String
        
        Private homePhone1Field As String
        
        Private homePhone2Field As String
        
        ''' <summary>
        ''' JobTitle and Title are distinct members, so a value put in one never shows up in the
        ''' other.
        ''' </summary>
        Private jobTitleField As String
        
        Private middleNameField As String
        
        Private mobilePhoneField As String
        
        Private stateField As String
        
        Private street1Field As String
        
        Private street2Field As String
        
        Private titleField As String
        
        ''' <summary>
        ''' WebPage is a plain string, and nothing here checks that it forms a valid address.
        ''' </summary>
        Private webPageField As String
        
        Private zipCodeField As String
        
        '''<remarks/>
        Public Property BusinessFax() As String
            Get
                ' The getter returns the stored string as it is, with no trimming. After a load it
                ' is Nothing whenever the response had no BusinessFax element.
                Return Me.businessFaxField
            End Get
            Set
                ' Any value is accepted, Nothing included. Nothing drops the element from the next
                ' request, while an empty string is written as an empty element, so the two are
                ' not interchangeable.
                Me.businessFaxField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property BusinessPhone1() As String
            Get
                ' XmlSerializer takes each element name from the property name. Renaming a
                ' property here changes the XML the service receives, unless an XmlElement
                ' attribute keeps the old name.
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
                ' The setter does no normalising. "Boston" and "boston" are stored and sent as
                ' different values.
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
                ' The address is stored as given, with no lowercasing or trimming. Two addresses
                ' that differ only in case or in a trailing space stay different.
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
                ' After a load this is Nothing if the response left the element out, so code that
                ' concatenates names should allow for a missing part.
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
                ' Assigning "" instead of Nothing writes an empty MiddleName element rather than
                ' omitting it.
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
                ' State has no fixed length or list of codes here. An abbreviation and a full name
                ' are both kept as given.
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
                ' Street2 may be set while Street1 stays Nothing; each one is serialized on its
                ' own.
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
                ' ZipCode is a string, not a number, so leading zeros and letters survive the
                ' round trip unchanged.
                Me.zipCodeField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/BBWS")>  _
    Public Class User
        Inherits UserInfo
        
        ''' <summary>
        ''' XmlSerializer writes base-class members first. The XML for a User starts with the
        ''' BbObject Id, then the UserInfo strings, then the members declared here. DataSourceId
        ''' here is separate from CourseMembership.DataSourceId.
        ''' </summary>
        Private batchUidField As String
        
        ''' <summary>
        ''' BirthDate is a BbDateTime, not a System.DateTime. Its XML form is set by that type, not
        ''' by the xsd:dateTime format.
        ''' </summary>
        Private birthDateField As BbDateTime
        
        Private dataSourceIdField As BbId
        
        ''' <summary>
        ''' An enum field starts at value 0, its first member, so an unset EducationLevel is
        ''' Unknown. With a single member, that is the only value XmlSerializer can write, and an
        ''' integer cast to any other value makes serialization throw.
        ''' </summary>
        Private educationLevelField As UserEducationLevel
        
        ''' <summary>
        ''' Gender starts at Unknown, its only member. A response whose gender text names no member
        ''' of the enum makes deserialization throw.
        ''' </summary>
        Private genderField As UserGender
        
        ''' <summary>
        ''' InstitutionalRole starts at Student, which has value 0, so a User sent without setting
        ''' it goes out as Student. Faculty, value 1, has to be assigned explicitly.
        ''' </summary>
        Private institutionalRoleField As UserInstRole
        
        ''' <summary>
        ''' IsAvailable and the four Show flags use BbBoolean rather than Boolean. Their XML form
        ''' therefore follows that type, not xsd:boolean true/false text.
        ''' </summary>
        Private isAvailableField As BbBoolean
        
        Private isInfoPublicField As BbBoolean
        
        ''' <summary>
        ''' Password is an ordinary string member, written as element text like every other string
        ''' here. Any request that serializes this User carries it exactly as assigned.
        ''' </summary>
        Private passwordField As String
        
        ''' <summary>
        ''' Settings is a free string; nothing here parses or checks what it holds.
        ''' </summary>
        Private settingsField As String
        
        Private showAddContactInfoField As BbBoolean
        
        Private showAddressInfoField As BbBoolean
        
        Private showEmailInfoField As BbBoolean
        
        Private showWorkInfoField As BbBoolean
        
        ''' <summary>
        ''' StudentId, UserName and BatchUid are independent strings. None of them is derived from
        ''' another.
        ''' </summary>
        Private studentIdField As String
        
        ''' <summary>
        ''' SystemRole starts at None, value 0 and its only member, so every User written here
        ''' carries None unless an undefined value is cast in, which makes serialization fail.
        ''' </summary>
        Private systemRoleField As UserSystemRole
        
        Private userNameField As String
        
        '''<remarks/>
        Public Property BatchUid() As String
            Get
                ' BatchUid left as Nothing is omitted from the XML, not sent empty.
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
                ' Returns Unknown for a User built locally and never assigned, because the field
                ' starts at the enum's zero value.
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
                ' The setter accepts any value of the enum type, including a number cast in that
                ' names no member. The check happens only when XmlSerializer writes the object.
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
                ' The getter hands back the password exactly as stored, with no masking.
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
                ' UserName is Nothing on a fresh User, so code that compares or trims it has to
                ' handle Nothing first.
                Return Me.userNameField
            End Get
            Set
                Me.userNameField = value
            End Set
        End Property
    End Class
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LoadByIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the values the call returned; Result reads only index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Being Friend, this constructor can be called only from this assembly. The exception,
        ''' cancelled flag and user state go to AsyncCompletedEventArgs, which exposes them as
        ''' Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array is kept by reference; it is not copied.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As User
            Get
                ' RaiseExceptionIfNecessary throws InvalidOperationException if the call was
                ' cancelled, or TargetInvocationException wrapping Error if it failed. A Completed
                ' handler should test e.Error and e.Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                ' CType passes Nothing through, so if results(0) is Nothing, Result is Nothing
                ' rather than an error. An object of another type makes the cast throw
                ' InvalidCastException.
                Return CType(Me.results(0),User)
            End Get
        End Property
    End Class
 
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LoadByExternalUserKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As User
            Get
                ' Same guard as LoadById: reading Result after a failed or cancelled call throws
                ' instead of returning.
                Me.RaiseExceptionIfNecessary
                ' Returns the single User at index 0. If results(0) is Nothing, the caller gets
                ' Nothing and must check before using its members.
                Return CType(Me.results(0),User)
            End Get
        End Property
    End Class
 
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SaveCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As User
            Get
                ' Reading Result after a failed save throws, so a handler that only wants to know
                ' whether the save worked should look at e.Error.
                Me.RaiseExceptionIfNecessary
                ' The User comes from results(0), the object read from the service's answer.
                Return CType(Me.results(0),User)
            End Get
        End Property
    End Class
 
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LoadAllUsersCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As User()
            Get
                ' Throws on error or cancellation before any array is touched.
                Me.RaiseExceptionIfNecessary
                ' The cast does not copy the array. Nothing stays Nothing and an empty answer has
                ' Length 0, so loops over Result should check for Nothing before reading Length.
                Return CType(Me.results(0),User())
            End Get
        End Property
    End Class
 
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LoadUsersByTemplateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As User()
            Get
                ' Same error and cancel check as the other Result properties.
                Me.RaiseExceptionIfNecessary
                ' A template that matches no one gives whatever results(0) holds: Nothing or an
                ' empty User array, which callers should both handle.
                Return CType(Me.results(0),User())
            End Get
        End Property
    End Class
 
    '''<remarks/>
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
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws first if the call failed or was cancelled.
                Me.RaiseExceptionIfNecessary
                ' CType to String goes through the VB runtime conversion, so Nothing comes back as
                ' Nothing rather than an empty string.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
 
End Namespace
