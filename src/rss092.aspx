<%@ Page AutoEventWireup="false" Inherits="RSS092" ContentType="text/xml" %><asp:Literal ID="RSSFeed" runat="server" />
