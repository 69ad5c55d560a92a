<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web._Error" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>エラー</title>
    <script src="js/btnclick.js"></script>
</head>
<body id="body1" runat="server">
    <form id="form1" runat="server">
        <h1>エラーが発生しました</h1>
        <p><asp:Label ID="LblAnnotation" runat="server" /></p>
        <p><asp:TextBox ID="TxtPassword" runat="server" TextMode="Password" /></p>
        <p><asp:Literal ID="LtlBackButton" runat="server" /> <asp:Literal ID="LtlDefaultButton" runat="server" /></p>
        <asp:HiddenField ID="hdnReferrer" runat="server" />
        <asp:HiddenField ID="hdnSetData" runat="server" />
        <asp:Button ID="btnClick" runat="server" Text="送信" style="display:none" />
        <asp:Literal ID="LtlPatlite" runat="server" />
    </form>
</body>
</html>
