<%@ WebService Language="VB" Class="SoapHost.WebCTGradebook" %>
