<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.ReportHourly" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>開票画面</title>
</head>
<body>
    <form id="form1" runat="server">
        <h1>時間別集計</h1>
        <p><asp:CheckBox ID="ChkAll" runat="server" Text="全投票所" /></p>
        <asp:Button ID="BtnDownload" runat="server" Text="ダウンロード" />
        <p><a id="btnBack" runat="server">もどる</a></p>
    </form>
</body>
</html>
