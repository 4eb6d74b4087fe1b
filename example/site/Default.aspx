<%@ Page Language="C#" %>
<%@ Register TagPrefix="vf" Namespace="VitalFactorsPortal.WebParts" Assembly="VitalFactorsPortalWebParts" %>
<%-- The host's part: a page that places the web parts, opened as /?login=LOGIN. --%>
<html>
<head><title>VitalFactors Portal</title></head>
<body>
<form runat="server">
<vf:VitalFactors id="VitalFactors1" runat="server" WS_URL="http://localhost:8080/VFP/VitalFactorsPortalWS.asmx" />
<vf:VitalFactors2 id="VitalFactors2Part" runat="server" WS_URL="http://localhost:8080/VFP/VitalFactorsPortalWS.asmx" />
</form>
</body>
</html>
