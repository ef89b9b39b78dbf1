<%@ WebService Language="VB" Class="SoapHost.WebCTContext" %>
