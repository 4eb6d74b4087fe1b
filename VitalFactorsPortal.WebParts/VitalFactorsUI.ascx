<%@ Control Language="C#" AutoEventWireup="false" Inherits="VitalFactorsPortal.WebParts.VitalFactorsUI" %>
<%@ Register TagPrefix="sc" Namespace="StrengthControls.Scrolling" Assembly="StrengthControls" %>
<sc:SmartScroller id="SmartScroller1" runat="server" />
<asp:DropDownList id="ddlDateSelector" runat="server" AutoPostBack="True" />
<asp:Button id="btnShowGoals" runat="server" Text="Show Goals" />
<asp:DataGrid id="grdVitalFactors" runat="server" AllowSorting="True">
  <Columns>
    <asp:TemplateColumn>
      <ItemTemplate><asp:Image runat="server" ImageUrl='<%# GetFaces(DataBinder.Eval(Container.DataItem, "Status").ToString()) %>' /></ItemTemplate>
    </asp:TemplateColumn>
  </Columns>
</asp:DataGrid>
