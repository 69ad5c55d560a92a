<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.Login2" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>ログイン</title>
</head>
<body id="body1" runat="server">
    <form id="form1" runat="server">
        <h1>ログイン</h1>
        <p>ID：<asp:TextBox ID="TxtId" runat="server" /></p>
        <p>パスワード：<asp:TextBox ID="TxtPassword" runat="server" TextMode="Password" /></p>
        <p><asp:Button ID="BtnLogin" runat="server" Text="ログイン" /></p>
        <p><asp:Label ID="LblMessage" runat="server" ForeColor="Red" /></p>
    </form>
</body>
</html>
