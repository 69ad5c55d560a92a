<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.Cleanup" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>データ初期化</title>
</head>
<body>
    <form id="form1" runat="server">
        <h1>データ初期化</h1>
        <h2>投票データ初期化（投票券T・投票T・投票ファイル）</h2>
        <p>管理者パスワード：<asp:TextBox ID="TxtPass1" runat="server" TextMode="Password" />
            <asp:Button ID="BtnClear1" runat="server" Text="投票データ初期化" /></p>
        <p><asp:Label ID="LblMessage1" runat="server" ForeColor="Red" /></p>
        <h2>全データ初期化（システムＭ以外の全テーブル・投票ファイル）</h2>
        <p>管理者パスワード：<asp:TextBox ID="TxtPass2" runat="server" TextMode="Password" />
            <asp:Button ID="BtnClear2" runat="server" Text="全データ初期化" /></p>
        <p><asp:Label ID="LblMessage2" runat="server" ForeColor="Red" /></p>
        <p><a id="btnBack" runat="server" href="#">もどる</a></p>
    </form>
</body>
</html>
