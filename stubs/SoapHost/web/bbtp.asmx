<%@ WebService Language="VB" Class="SoapHost.Bbtp" %>
