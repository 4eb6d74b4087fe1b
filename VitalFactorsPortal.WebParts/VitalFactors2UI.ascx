<%@ Control Language="C#" AutoEventWireup="false" Inherits="VitalFactorsPortal.WebParts.VitalFactors2UI" %>
<%@ Register TagPrefix="sc" Namespace="StrengthControls.Scrolling" Assembly="StrengthControls" %>
<%@ Register TagPrefix="fp" Namespace="FarPoint.Web.Spread" Assembly="FarPoint.Web.Spread" %>
<sc:SmartScroller id="SmartScroller1" runat="server" />
<asp:DropDownList id="ddlDateSelector" runat="server" AutoPostBack="True" />
<asp:Button id="btnShowGoals" runat="server" Text="Show Goals" />
<fp:FpSpread id="grdVitalFactors" runat="server" />
