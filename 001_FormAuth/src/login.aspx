<%@ Page AutoEventWireup="false" Inherits="FormAuth.WebForm1" %>
<html>
<body>
	<form runat="server">
		<p>Name: <asp:TextBox id="txtName" runat="server" /></p>
		<p>Password: <asp:TextBox id="txtPassword" TextMode="Password" runat="server" /></p>
		<asp:Button id="btnLogin" Text="Login" runat="server" />
		<asp:Label id="lbl" Visible="false" Text="Wrong name or password" runat="server" />
	</form>
</body>
</html>
