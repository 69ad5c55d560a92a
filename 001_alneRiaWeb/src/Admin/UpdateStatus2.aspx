<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.UpdateStatus2" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>暗号化設定</title>
</head>
<body>
    <form id="form1" runat="server">
        <h1>暗号化設定</h1>
        <p><asp:RadioButton ID="Rdo1" runat="server" GroupName="Rdo" Text="0：暗号化しない" /><br />
            <asp:RadioButton ID="Rdo2" runat="server" GroupName="Rdo" Text="1：暗号化する" /></p>
        <p><asp:Button ID="BtnUpdate" runat="server" Text="更新" /></p>
        <p><asp:Label ID="LblMessage" runat="server" ForeColor="Red" /></p>
        <p><a id="btnBack" runat="server" href="#">もどる</a></p>
    </form>
</body>
</html>
