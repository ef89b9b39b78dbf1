<%@ WebService Language="VB" Class="SoapHost.WebCTAVGradeBook" %>
