<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.ReportKoho" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>開票画面</title>
    <script type="text/javascript">
        // Loads the download page in a hidden frame; it streams the workbook the click left in the session.
        function InsertIFrameDownloadPage(url) {
            var f = document.createElement('iframe');
            f.style.display = 'none';
            f.src = url;
            document.body.appendChild(f);
        }
        // While the server counts, the bar advances one step a tenth of a second up to its maximum.
        function StartProgress() {
            var bar = document.getElementById('progress');
            document.getElementById('BtnDownload').style.display = 'none';
            document.getElementById('BtnDownloadDummy').style.display = '';
            bar.style.display = '';
            setInterval(function () { if (bar.value < bar.max) bar.value += 1; }, 100);
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <h1>候補者別集計</h1>
        <p><asp:CheckBox ID="ChkAll" runat="server" Text="全投票所" /></p>
        <p>
            <asp:RadioButton ID="Chk_O1" runat="server" GroupName="Order" Text="得票順" />
            <asp:RadioButton ID="Chk_O2" runat="server" GroupName="Order" Text="届出順" />
        </p>
        <asp:Button ID="BtnDownload" runat="server" Text="ダウンロード" />
        <asp:Button ID="BtnDownloadDummy" runat="server" Text="集計中..." Enabled="false" style="display:none" />
        <p><progress id="progress" max="<%= maxValue %>" value="0" style="display:none"></progress></p>
        <p><a id="btnBack" runat="server">もどる</a></p>
    </form>
    <script type="text/javascript">
        // Only the download button submits the form (もどる posts through form.submit(), which fires no submit event).
        document.getElementById('form1').addEventListener('submit', StartProgress);
    </script>
</body>
</html>
