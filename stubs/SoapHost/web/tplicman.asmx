<%@ WebService Language="VB" Class="SoapHost.TPLicMan" %>
