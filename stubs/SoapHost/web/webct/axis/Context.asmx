<%@ WebService Language="VB" Class="SoapHost.WebCTAVContext" %>
