<%@ WebService Language="VB" Class="SoapHost.WebCTAVMail" %>
