<%@ WebService Language="VB" Class="SoapHost.BbCourseWS" %>
