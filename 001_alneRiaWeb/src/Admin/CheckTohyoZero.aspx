<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.CheckTohyoZero" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>投票データゼロ確認</title>
</head>
<body>
    <form id="form1" runat="server">
        <h1>投票データゼロ確認</h1>
        <p><asp:Button ID="BtnCheck" runat="server" Text="照合" /></p>
        <p><asp:Label ID="LblMessage" runat="server" ForeColor="Red" /></p>
        <p><asp:Button ID="BtnKaisi" runat="server" Text="開始" /></p>
        <p><a id="btnBack" runat="server" href="#">もどる</a></p>
    </form>
</body>
</html>
