<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.SenkyoList" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>選挙一覧</title>
    <script src="js/btnclick.js"></script>
</head>
<body id="body1" runat="server">
    <form id="form1" runat="server">
        <h1>投票する選挙を選んでください</h1>
        <ul>
            <asp:Literal ID="LtlList" runat="server" />
        </ul>
        <p><asp:Label ID="LblMessage" runat="server" /></p>
        <asp:Panel ID="PnlProgress" runat="server">
            <p>しばらくお待ちください…</p>
        </asp:Panel>
        <asp:HiddenField ID="hdnSetData" runat="server" />
        <asp:Button ID="btnClick" runat="server" Text="送信" style="display:none" />
        <asp:Literal ID="LtlPatlite" runat="server" />
        <asp:Literal ID="LtlTimerOn" runat="server" />
    </form>
</body>
</html>
