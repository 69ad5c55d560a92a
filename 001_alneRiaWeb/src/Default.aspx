<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web._Default" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>投票開始</title>
</head>
<body id="body1" runat="server">
    <form id="form1" runat="server">
        <h1 id="caption" runat="server">電子投票</h1>
        <p><asp:Label ID="LblMessage" runat="server" /></p>
        <asp:Panel ID="PnlStartButton" runat="server">
            <p><a id="btnLogin" runat="server" class="btn" href="#">投票を始める</a></p>
        </asp:Panel>
        <asp:Panel ID="PnlTaioBrowser" runat="server">
            <p>対応ブラウザ：最新の Chrome、Firefox、Edge、Safari</p>
        </asp:Panel>
        <asp:Panel ID="PnlProgress" runat="server">
            <p>しばらくお待ちください…</p>
        </asp:Panel>
        <asp:Literal ID="LtlPatlite" runat="server" />
        <asp:Literal ID="LtlTimerOff" runat="server" />
    </form>
</body>
</html>
