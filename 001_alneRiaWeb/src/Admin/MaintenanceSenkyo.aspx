<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.MaintenanceSenkyo" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>選挙Ｍメンテナンス</title>
</head>
<body>
    <form id="form1" runat="server" enctype="multipart/form-data">
        <h1>選挙Ｍメンテナンス</h1>
        <p><asp:Button ID="BtnDownload" runat="server" Text="ダウンロード" /></p>
        <p><asp:FileUpload ID="FileUpload1" runat="server" />
            <asp:Button ID="BtnUpload" runat="server" Text="アップロード" /></p>
        <p><asp:Label ID="LblMessage" runat="server" ForeColor="Red" /></p>
        <p><a id="btnBack" runat="server" href="#">もどる</a></p>
    </form>
</body>
</html>
