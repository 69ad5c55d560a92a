<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.Voted" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>投票完了</title>
</head>
<body id="body1" runat="server">
    <form id="form1" runat="server">
        <h1><asp:Literal ID="LtlSenkyoMei" runat="server" /></h1>
        <p>次の内容で投票しました。</p>
        <div id="person" runat="server">
            <div><asp:Literal ID="LtlSenkyoMeiTate" runat="server" /></div>
            <div><asp:Literal ID="LtlKohoImg" runat="server" /></div>
            <div><asp:Literal ID="LtlKohoMei" runat="server" /></div>
            <div><asp:Literal ID="LtlSeitoMei" runat="server" /></div>
        </div>
    </form>
</body>
</html>
