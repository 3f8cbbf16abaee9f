<%@ Page AutoEventWireup="false" Inherits="Dealtime" ContentType="text/xml" %><asp:Literal ID="RSSFeed" runat="server" />
