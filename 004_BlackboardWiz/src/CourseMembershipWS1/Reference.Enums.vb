Option Strict Off
Option Explicit On

Imports System.Xml.Serialization

' The rest of the generated proxy of this service: the Completed event delegates, the enums and
' the classes its methods take and return.
Namespace CourseMembershipWS1

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub LoadByExternalCourseUserKeysCompletedEventHandler(ByVal sender As Object, ByVal e As LoadByExternalCourseUserKeysCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub DeleteCourseMembershipCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub SaveCompletedEventHandler(ByVal sender As Object, ByVal e As SaveCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub LoadByTemplateCompletedEventHandler(ByVal sender As Object, ByVal e As LoadByTemplateCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub GetMD5HashCompletedEventHandler(ByVal sender As Object, ByVal e As GetMD5HashCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Public Enum BbAuthenticationType

        '''<remarks/>
        BbAuthentication
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Public Enum UserEducationLevel

        '''<remarks/>
        Unknown
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Public Enum UserGender

        '''<remarks/>
        Unknown
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Public Enum UserInstRole

        '''<remarks/>
        Student

        '''<remarks/>
        Faculty
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Public Enum UserSystemRole

        '''<remarks/>
        None
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Public Enum CourseMembershipRole

        '''<remarks/>
        Student
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blackboard.com/DotNet/WS")>  _
    Public Class BbLink
        ''' <summary>
        ''' With no XmlElement attribute of its own, XmlSerializer writes and reads this public
        ''' field as a child element named Name in the namespace given on the class. Renaming the
        ''' field therefore changes the XML the proxy sends and accepts. A field left as Nothing is
        ''' omitted from the output rather than written as an empty element.
        ''' </summary>
        Public Name As String
        ''' <summary>
        ''' Url is a plain String, so nothing here checks that it holds a well-formed address.
        ''' XmlSerializer emits it after Name, following the order in which the fields are declared.
        ''' When the incoming XML has no Url element, the field stays Nothing after deserialization,
        ''' so callers reading it must allow for that.
        ''' </summary>
        Public Url As String
    End Class
End Namespace
