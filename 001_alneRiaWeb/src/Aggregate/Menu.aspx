<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.Menu1" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>開票画面</title>
</head>
<body>
    <form id="form1" runat="server">
        <h1>メニュー</h1>
        <p>原本ファイルの日付 <asp:TextBox ID="txtDate" runat="server" /> (yyyy/MM/dd)</p>
        <p><asp:Label ID="LblMessage" runat="server" /></p>
        <ul>
            <li><asp:LinkButton ID="btnRep1" runat="server" Text="候補者別集計" /></li>
            <li><asp:LinkButton ID="btnRep2" runat="server" Text="日別集計" /></li>
            <li><asp:LinkButton ID="btnRep3" runat="server" Text="時間別集計" /></li>
        </ul>
        <asp:Button ID="BtnLogout" runat="server" Text="ログアウト" />
    </form>
</body>
</html>
