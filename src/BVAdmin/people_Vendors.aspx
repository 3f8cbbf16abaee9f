<%@ Page AutoEventWireup="false" Inherits="Users_Vendors" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminPeopleMenu" Src="AdminPeopleMenu.ascx" %>
<html>
<head runat="server"><title>Vendors</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="3" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminPeopleMenu ID="AdminPeopleMenu1" runat="server" /></td>
<td valign="top">
<h1>Vendors</h1>
<p><asp:HyperLink ID="lnkA" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=A&amp;EndCharacter=A" Text="A" />
<asp:HyperLink ID="lnkB" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=B&amp;EndCharacter=B" Text="B" />
<asp:HyperLink ID="lnkC" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=C&amp;EndCharacter=C" Text="C" />
<asp:HyperLink ID="lnkD" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=D&amp;EndCharacter=D" Text="D" />
<asp:HyperLink ID="lnkE" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=E&amp;EndCharacter=E" Text="E" />
<asp:HyperLink ID="lnkF" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=F&amp;EndCharacter=F" Text="F" />
<asp:HyperLink ID="lnkG" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=G&amp;EndCharacter=G" Text="G" />
<asp:HyperLink ID="lnkH" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=H&amp;EndCharacter=H" Text="H" />
<asp:HyperLink ID="lnkI" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=I&amp;EndCharacter=I" Text="I" />
<asp:HyperLink ID="lnkJ" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=J&amp;EndCharacter=J" Text="J" />
<asp:HyperLink ID="lnkK" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=K&amp;EndCharacter=K" Text="K" />
<asp:HyperLink ID="lnkL" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=L&amp;EndCharacter=L" Text="L" />
<asp:HyperLink ID="lnkM" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=M&amp;EndCharacter=M" Text="M" />
<asp:HyperLink ID="lnkN" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=N&amp;EndCharacter=N" Text="N" />
<asp:HyperLink ID="lnkO" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=O&amp;EndCharacter=O" Text="O" />
<asp:HyperLink ID="lnkP" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=P&amp;EndCharacter=P" Text="P" />
<asp:HyperLink ID="lnkQ" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=Q&amp;EndCharacter=Q" Text="Q" />
<asp:HyperLink ID="lnkR" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=R&amp;EndCharacter=R" Text="R" />
<asp:HyperLink ID="lnkS" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=S&amp;EndCharacter=S" Text="S" />
<asp:HyperLink ID="lnkT" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=T&amp;EndCharacter=T" Text="T" />
<asp:HyperLink ID="lnkU" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=U&amp;EndCharacter=U" Text="U" />
<asp:HyperLink ID="lnkV" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=V&amp;EndCharacter=V" Text="V" />
<asp:HyperLink ID="lnkW" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=W&amp;EndCharacter=W" Text="W" />
<asp:HyperLink ID="lnkX" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=X&amp;EndCharacter=X" Text="X" />
<asp:HyperLink ID="lnkY" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=Y&amp;EndCharacter=Y" Text="Y" />
<asp:HyperLink ID="lnkZ" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=Z&amp;EndCharacter=Z" Text="Z" />
<asp:HyperLink ID="lnkNumber" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=0&amp;EndCharacter=9" Text="#" />
<asp:HyperLink ID="lnkAll" runat="server" NavigateUrl="people_Vendors.aspx?StartCharacter=&amp;EndCharacter=ZZZZZZZZ" Text="All" /></p>
<p><asp:Label ID="lblUsers" runat="server" />
<asp:ImageButton ID="AddUserButton" runat="server" AlternateText="Add New Vendor" /></p>
<asp:DataGrid ID="dgUsers" runat="server" AutoGenerateColumns="false" DataKeyField="ID" AllowPaging="true" PageSize="20" CellPadding="3">
<Columns>
<asp:BoundColumn DataField="DisplayName" HeaderText="Name" />
<asp:BoundColumn DataField="EmailAddress" HeaderText="Email" />
<asp:ButtonColumn CommandName="Edit" Text="Edit" />
<asp:ButtonColumn CommandName="Delete" Text="Delete" />
</Columns>
</asp:DataGrid>
</td></tr></table>
</form>
</body>
</html>
