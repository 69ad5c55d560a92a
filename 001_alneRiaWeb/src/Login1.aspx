<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.Login1" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>投票券読み取り</title>
</head>
<body id="body1" runat="server">
    <form id="form1" runat="server">
        <h1>投票券のバーコードを読み取ってください</h1>
        <p><asp:TextBox ID="TxtBarcode" runat="server" autocomplete="off" onfocus="this.select()" /></p>
        <p><asp:Label ID="LblMessage" runat="server" ForeColor="Red" /></p>
    </form>
</body>
</html>
