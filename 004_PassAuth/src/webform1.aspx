<%@ Page AutoEventWireup="false" Inherits="PassAuth.WebForm1" %>
<%@ Register TagPrefix="uc" TagName="passport" Src="passport.ascx" %>
<html>
<body>
	<form runat="server">
		<uc:passport runat="server" />
		<p><asp:Label id="lblLogin" Text="Please sign in with your Passport." runat="server" /></p>
		<p><asp:Label id="lbl" Text="Your Passport profile:" runat="server" /></p>
		<p>PUID: <asp:Label id="lblPUID" runat="server" /></p>
		<p>First name: <asp:Label id="lblFName" runat="server" /></p>
		<p>Last name: <asp:Label id="lblLName" runat="server" /></p>
		<p>E-mail: <asp:Label id="lblEmail" runat="server" /></p>
	</form>
</body>
</html>
