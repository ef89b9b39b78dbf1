<%@ WebService Language="VB" Class="SoapHost.WebCTAVCalendar" %>
