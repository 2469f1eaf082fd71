<%@ Page AutoEventWireup="false" Inherits="Obsalia_Login" %>
<%-- Stand-in for the program's sign-in page ~/Obsalia/Login.aspx, which is not part of this code: it signs in any login name and checks no password. --%>
<!DOCTYPE html>
<html>
<head><title>Sign in</title></head>
<body>
    <form id="form1" runat="server">
        Login name: <asp:TextBox ID="txtLoginName" runat="server" />
        <asp:RequiredFieldValidator ID="rfvLoginName" runat="server" ControlToValidate="txtLoginName" ErrorMessage="Please enter your login name." />
        <asp:Button ID="btnSignIn" runat="server" Text="Sign in" />
    </form>
</body>
</html>
