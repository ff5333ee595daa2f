<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="import.aspx.vb" Inherits="admin_passwordresetportal_badpasswords_import" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
<link href="~/App_Themes/stylesheet-8000.css" rel="stylesheet" type="text/css" />
<title></title>
</head>
<body>
    <form id="form1" runat="server">
    <div id="paddingContainer" class="paddingContainer">
    <div class="title">Import Bad Passwords</div>
    Text file, one password a line: <asp:FileUpload ID="ImportFileUpload" runat="server" />
    <asp:Label ID="MessageLabel" runat="server" CssClass="error"></asp:Label>
    <div style="margin-top: 8px;">
    <asp:LinkButton ID="ImportButton" runat="server" CssClass="stLink">Import</asp:LinkButton>&nbsp;|&nbsp;
    <asp:LinkButton ID="CancelButton" runat="server" CssClass="stLink" CausesValidation="false">Cancel</asp:LinkButton>
    </div>
    </div>
    </form>
</body>
</html>
