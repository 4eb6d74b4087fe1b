<%@ Page Language="C#" %>
<%@ Register TagPrefix="vf" Namespace="VitalFactorsPortal.WebParts" Assembly="VitalFactorsPortalWebParts" %>
<%-- The tests' own page: the VitalFactors web part with no WS_URL. --%>
<html><body><form runat="server"><vf:VitalFactors id="VitalFactors1" runat="server" /></form></body></html>
