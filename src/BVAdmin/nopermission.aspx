<%@ Page AutoEventWireup="false" Inherits="nopermission" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<html>
<head runat="server"><title>No Permission</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="-1" />
<h1>No Permission</h1>
<bvc:WebPageMessage ID="WebPageMessage1" runat="server" />
<p>Your account does not have permission to view the page you asked for. <a href="Login.aspx">Sign in as another user</a> or go back to the <a href="admindefault.aspx">administration home page</a>.</p>
</form>
</body>
</html>
