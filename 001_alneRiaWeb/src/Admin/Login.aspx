<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.Login" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>ログイン</title>
</head>
<body>
    <form id="form1" runat="server">
        <h1>管理画面ログイン</h1>
        <%-- Mono's FormsAuthentication.RedirectFromLoginPage ignores defaultUrl and, without a ReturnUrl, goes to the site's Default.aspx: the menu is named here (a ReturnUrl in the query string still comes first) --%>
        <input type="hidden" name="ReturnUrl" value="Menu.aspx" />
        <p>ID：<asp:TextBox ID="TxtId" runat="server" /></p>
        <p>パスワード：<asp:TextBox ID="TxtPassword" runat="server" TextMode="Password" /></p>
        <p><asp:Button ID="BtnLogin" runat="server" Text="ログイン" /></p>
        <p><asp:Label ID="LblMessage" runat="server" ForeColor="Red" /></p>
    </form>
</body>
</html>
