<%@ Page AutoEventWireup="false" Inherits="Orders_PrintInvoice" %>
<%@ Register TagPrefix="uc" TagName="Invoice" Src="invoice.ascx" %>
<html>
<head runat="server"><title>Invoice</title></head>
<body>
<form id="form1" runat="server">
<asp:DataList ID="DataList1" runat="server">
<ItemTemplate><uc:Invoice ID="Invoice1" runat="server" /></ItemTemplate>
<SeparatorTemplate><hr /></SeparatorTemplate>
</asp:DataList>
</form>
</body>
</html>
