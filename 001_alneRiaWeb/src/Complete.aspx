<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.Complete" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>投票終了</title>
</head>
<body id="body1" runat="server">
    <form id="form1" runat="server">
        <p><asp:Label ID="LblMessage" runat="server" /></p>
        <asp:Panel ID="PnlNextImage" runat="server">
            <p>次の選挙の投票へ進みます。</p>
        </asp:Panel>
        <asp:Panel ID="PnlThanksImage" runat="server">
            <p>ご投票ありがとうございました。</p>
        </asp:Panel>
        <asp:Panel ID="PnlCloseMessage" runat="server">
            <p>ブラウザを閉じて終了してください。</p>
        </asp:Panel>
        <asp:Panel ID="PnlProgress" runat="server">
            <p>しばらくお待ちください…</p>
        </asp:Panel>
    </form>
</body>
</html>
