<%@ Control AutoEventWireup="false" Inherits="TorriTra.IXNOTRO.Plugins.CCProcessors.TestCardProcessorEditor" %>
<p>Test card processor (stand-in): it declines every charge.</p>
<table>
<tr><td>Decline message</td><td><asp:TextBox ID="DeclineMessageField" runat="server" Columns="50" /></td></tr>
</table>
<p><asp:Button ID="btnCancel" runat="server" Text="Cancel" CausesValidation="false" />
<asp:Button ID="btnSave" runat="server" Text="Save" /></p>
