<%@ Page AutoEventWireup="false" Inherits="ConfigureDefault" %>
<html>
<head><title>Database Setup</title><link rel="stylesheet" href="styles.css" /></head>
<body>
<form id="form1" runat="server">
<h1>Database Setup</h1>
<h2>Connection String</h2>
<asp:Label ID="Label1" runat="server" AssociatedControlID="ConnectionStringField" Text="Connection string" />
<asp:TextBox ID="ConnectionStringField" runat="server" Columns="80" />
<asp:Button ID="Button1" runat="server" Text="Test and Save Connection String" />
<br /><asp:Label ID="lblConnectionString" runat="server" />
<br /><asp:Label ID="lblError" runat="server" CssClass="ErrorMessage" />
<h2>Create a New Database</h2>
<table>
<tr><td>Server</td><td><asp:TextBox ID="SQLServerName" runat="server" /></td></tr>
<tr><td>Database name</td><td><asp:TextBox ID="SQLDatabaseName" runat="server" /></td></tr>
<tr><td>Username</td><td><asp:TextBox ID="SQLUsername" runat="server" /></td></tr>
<tr><td>Password</td><td><asp:TextBox ID="SQLPassword" runat="server" TextMode="Password" /></td></tr>
</table>
<asp:Button ID="Button2" runat="server" Text="Create Database" />
<br /><asp:Label ID="lblCreateDatabaseResponse" runat="server" />
<h2>Check the Database</h2>
<asp:Button ID="Button3" runat="server" Text="Check for Tables" />
<asp:Button ID="Button4" runat="server" Text="Check for Stored Procedures" />
<asp:Button ID="Button5" runat="server" Text="Create Tables" />
<asp:Button ID="Button6" runat="server" Text="Create Stored Procedures" />
<asp:Button ID="Button8" runat="server" Text="Fill Data" />
<br /><asp:Label ID="lblCheckResponse" runat="server" />
</form>
</body>
</html>
