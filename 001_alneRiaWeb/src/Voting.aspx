<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.Voting" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>投票中</title>
</head>
<body id="body1" runat="server">
    <form id="form1" runat="server">
        <h1><asp:Literal ID="LtlSenkyoMei" runat="server" /></h1>
        <p><asp:Image ID="imgLoading" runat="server" ImageUrl="img/blank.png" AlternateText="" /> 投票しています。しばらくお待ちください…</p>
        <asp:Literal ID="LtlTimerOff" runat="server" />
    </form>
</body>
</html>
