<%@ WebService Language="C#" Class="VitalFactorsPortal.VitalFactorsPortalWS" %>
