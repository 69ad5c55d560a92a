<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.Keypad" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>名前検索</title>
</head>
<body id="body1" runat="server">
    <form id="form1" runat="server">
        <h1><asp:Literal ID="LtlSenkyoMei" runat="server" /></h1>
        <p>候補者の名前の最初の文字を選んでください</p>
        <ul>
            <asp:Literal ID="LtlKeypad" runat="server" />
        </ul>
    </form>
</body>
</html>
