<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.Login3" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>開票画面</title>
</head>
<body>
    <form id="form1" runat="server">
        <h1>ログイン</h1>
        <table>
            <tr><td>ID</td><td><asp:TextBox ID="TxtId" runat="server" /></td></tr>
            <tr><td>パスワード</td><td><asp:TextBox ID="TxtPassword" runat="server" TextMode="Password" /></td></tr>
        </table>
        <asp:Button ID="BtnLogin" runat="server" Text="ログイン" />
        <p><asp:Label ID="LblMessage" runat="server" ForeColor="Red" /></p>
    </form>
</body>
</html>
