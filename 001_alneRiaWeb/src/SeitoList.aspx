<%@ Page Language="C#" AutoEventWireup="false" Inherits="alneRia.Web.SeitoList" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>政党一覧</title>
    <script src="js/btnclick.js"></script>
</head>
<body id="body1" runat="server">
    <form id="form1" runat="server">
        <h1><asp:Literal ID="LtlSenkyoMei" runat="server" /></h1>
        <div id="vote" runat="server">
            <p><asp:Label ID="lblNumOfVotes" runat="server" /></p>
            <p>候補者の政党を選んでください</p>
            <ul>
                <asp:Literal ID="LtlSeitoList" runat="server" />
            </ul>
            <p><asp:Literal ID="LtlAllButton" runat="server" /></p>
        </div>
        <asp:HiddenField ID="hdnSetData" runat="server" />
        <asp:Button ID="btnClick" runat="server" Text="送信" style="display:none" />
    </form>
</body>
</html>
