<%@ Page AutoEventWireup="false" Inherits="Orders_PrintAdminOrderRecord" %>
<%@ Register TagPrefix="uc" TagName="AdminOrderRecord" Src="AdminOrderRecord.ascx" %>
<html>
<head runat="server"><title>Admin Order Record</title></head>
<body>
<form id="form1" runat="server">
<p><asp:ImageButton ID="ImageButton1" runat="server" AlternateText="Continue" /></p>
<asp:DataList ID="DataList1" runat="server" DataKeyField="id">
<ItemTemplate><uc:AdminOrderRecord ID="AdminOrderRecord1" runat="server" /></ItemTemplate>
<SeparatorTemplate><hr /></SeparatorTemplate>
</asp:DataList>
<p><asp:ImageButton ID="btnOK" runat="server" AlternateText="Continue" /></p>
</form>
</body>
</html>
