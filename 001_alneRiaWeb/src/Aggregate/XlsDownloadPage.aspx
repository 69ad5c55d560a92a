<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.XlsDownloadPage" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>ダウンロード</title>
</head>
<body>
    <form id="form1" runat="server">
    </form>
</body>
</html>
