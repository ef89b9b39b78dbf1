<%@ WebService Language="VB" Class="SoapHost.BbCourseMembershipWS" %>
