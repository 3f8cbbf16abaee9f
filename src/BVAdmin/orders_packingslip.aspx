<%@ Page AutoEventWireup="false" Inherits="Orders_PackingSlip" %>
<%@ Register TagPrefix="uc" TagName="PackingSlip" Src="PackingSlip.ascx" %>
<html>
<head runat="server"><title>Packing Slip</title></head>
<body>
<form id="form1" runat="server">
<asp:DataList ID="DataList1" runat="server">
<ItemTemplate><uc:PackingSlip ID="PackingSlip1" runat="server" /></ItemTemplate>
<SeparatorTemplate><hr /></SeparatorTemplate>
</asp:DataList>
</form>
</body>
</html>
