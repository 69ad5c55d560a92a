<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.KohoList" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>候補者一覧</title>
    <style>#list { font-size: 200%; } #list img { width: 240px; }</style>
</head>
<body id="body1" runat="server">
    <form id="form1" runat="server">
        <h1><asp:Literal ID="LtlSenkyoMei" runat="server" /></h1>
        <p>投票する候補者を選んでください</p>
        <ul id="list">
            <asp:Literal ID="LtlKohoList" runat="server" />
        </ul>
    </form>
</body>
</html>
