<%@ Page AutoEventWireup="false" Inherits="Products_Reviews_Edit" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="ProductReviewEditor" Src="ProductReviewEditor.ascx" %>
<html>
<head runat="server"><title>Edit Review</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<h1>Edit Review</h1>
<uc:ProductReviewEditor ID="ProductReviewEditor1" runat="server" />
</form>
</body>
</html>
