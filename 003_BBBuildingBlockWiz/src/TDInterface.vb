Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
Public Delegate Sub exportGradesCompletedEventHandler(ByVal sender As Object, ByVal e As exportGradesCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
Public Delegate Sub getInstitutionsListCompletedEventHandler(ByVal sender As Object, ByVal e As getInstitutionsListCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
Public Delegate Sub getCourseListCompletedEventHandler(ByVal sender As Object, ByVal e As getCourseListCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
Public Delegate Sub validateUserCompletedEventHandler(ByVal sender As Object, ByVal e As validateUserCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
Public Delegate Sub importParticipantListCompletedEventHandler(ByVal sender As Object, ByVal e As importParticipantListCompletedEventArgs)
