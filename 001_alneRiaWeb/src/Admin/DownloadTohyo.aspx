<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.DownloadTohyo" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>投票データダウンロード</title>
</head>
<body>
    <form id="form1" runat="server">
        <h1>投票データダウンロード</h1>
        <p><asp:Button ID="BtnDownload" runat="server" Text="投票データダウンロード" /></p>
        <p><a id="btnBack" runat="server" href="#">もどる</a></p>
    </form>
</body>
</html>
