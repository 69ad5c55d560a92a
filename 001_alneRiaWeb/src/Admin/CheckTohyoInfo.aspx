<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.CheckTohyoInfo" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>未投票確認</title>
</head>
<body>
    <form id="form1" runat="server">
        <h1>未投票確認</h1>
        <p><asp:Button ID="BtnCheck" runat="server" Text="開始" /></p>
        <p><asp:Label ID="lblResult" runat="server" /></p>
        <asp:GridView ID="grdList" runat="server" />
        <p><a id="btnBack" runat="server" href="#">もどる</a></p>
    </form>
</body>
</html>
