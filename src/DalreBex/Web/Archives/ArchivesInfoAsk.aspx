<%@ Page Language="C#" AutoEventWireup="false" Inherits="DalreBex.Web.Archives.ArchivesInfoAskSM" %>
<%@ Register TagPrefix="dalre" Namespace="DalreBex.UserControl" Assembly="DalreBex.Web" %>
<%@ Register TagPrefix="talra" Namespace="TalraLix" Assembly="DalreBex.Web" %>
<!DOCTYPE html>
<html>
<head>
    <meta charset="utf-8" />
    <title><%: strglbPageTitle %></title>
    <link rel="stylesheet" type="text/css" href="../css/<%: htc %>" />
    <script type="text/javascript">
        var archivesID = "<%: strArchID %>", archivesType = "<%: strTypeEngName %>", isreadonly = "<%: isreadonly %>";
        var msgAlertNo = "<%: strglbmsgAlertNo %>", msgAlertExistNo = "<%: strglbmsgAlertExistNo %>", msgAlertSuccess = "<%: strglbmsgAlertSuccess %>";
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <h1><%: strglbPageTitle %></h1>
        <table id="Table2" runat="server" class="header">
            <tr>
                <td class="td"><%: strglbType %>：</td><td class="td2"><%: strType %></td>
                <td class="td"><%: strglbGovType %>：</td><td class="td2"><%: strGovType %></td>
            </tr>
            <tr>
                <td class="td"><%: strglbSecret %>：</td><td class="td2"><%: strSecretName %></td>
                <td class="td"><%: strglbExigence %>：</td><td class="td2"><%: strExigenceName %></td>
            </tr>
            <tr>
                <td class="td"><%: strglbTitle %>：</td><td class="td2" colspan="3"><%: strTitle %></td>
            </tr>
            <tr>
                <td class="td"><%: strglbUserName %>：</td><td class="td2"><%: strUserName %></td>
                <td class="td"><%: strglbUserDeptName %>：</td><td class="td2"><%: strUserDeptName %></td>
            </tr>
            <tr>
                <td class="td"><%: strglbZh %></td><td class="td2"><%: strZh %> <%: strNo %></td>
                <td class="td"></td><td class="td2"><%: strDate %></td>
            </tr>
        </table>
        <table id="Table1" runat="server" class="fields"></table>
        <div class="attachments"><%: strFuJian %>：<dalre:UploadFile ID="UploadFile1" runat="server" /></div>
        <talra:SelleRix ID="SelleRix1" runat="server" />
        <div class="buttons">
            <input type="button" value="<%: strBtnPrintPaper %>" />
            <input type="button" value="<%: strbtnPrintContent %>" />
            <input type="button" value="<%: strglbbtnFF %>" title="<%: strglbbtnFFInfo %>" />
            <input type="button" value="<%: strglbBtnUpBH %>" />
        </div>
        <div id="advice" class="advice" style="<%: displayStyle %>">
            <input type="button" value="<%: strInsertAdvice %>" />
            <input type="button" value="<%: strEditAdvice %>" />
            <input type="button" value="<%: strbtnPrintAdvice %>" />
        </div>
    </form>
</body>
</html>
