<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.Menu" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>メニュー</title>
</head>
<body>
    <form id="form1" runat="server">
        <h1>メニュー</h1>
        <h2>マスタメンテナンス</h2>
        <ul>
            <li><asp:LinkButton ID="lnkMM1" runat="server" Text="システムＭ" /></li>
            <li><asp:LinkButton ID="lnkMM2" runat="server" Text="選挙Ｍ" /></li>
            <li><asp:LinkButton ID="lnkMM3" runat="server" Text="政党Ｍ" /></li>
            <li><asp:LinkButton ID="lnkMM4" runat="server" Text="候補者Ｍ" /></li>
            <li><asp:LinkButton ID="lnkMM5" runat="server" Text="会員Ｍ" /></li>
        </ul>
        <h2>データダウンロード</h2>
        <ul>
            <li><asp:LinkButton ID="lnkTDL1" runat="server" Text="投票券データダウンロード" /></li>
            <li><asp:LinkButton ID="lnkTDL2" runat="server" Text="投票データダウンロード" /></li>
        </ul>
        <h2>確認</h2>
        <ul>
            <li><asp:LinkButton ID="lnkTZ1" runat="server" Text="投票データゼロ確認" /></li>
            <li><asp:LinkButton ID="lnkTC1" runat="server" Text="未投票確認" /></li>
        </ul>
        <h2>初期化・設定</h2>
        <ul>
            <li><asp:LinkButton ID="lnkIN1" runat="server" Text="データ初期化" /></li>
            <li><asp:LinkButton ID="lnkAS1" runat="server" Text="暗号化設定" /></li>
        </ul>
        <p><asp:Button ID="BtnLogout" runat="server" Text="ログアウト" /></p>
    </form>
</body>
</html>
