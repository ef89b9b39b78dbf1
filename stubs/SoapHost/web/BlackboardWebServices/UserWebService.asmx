<%@ WebService Language="VB" Class="SoapHost.BbUserWS" %>
