<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="add.aspx.vb" Inherits="admin_passwordresetportal_badpasswords_add" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
<link href="~/App_Themes/stylesheet-8000.css" rel="stylesheet" type="text/css" />
<title></title>
</head>
<body>
    <form id="form1" runat="server">
    <div id="paddingContainer" class="paddingContainer">
    <div class="title">Add Bad Password</div>
    Password: <asp:TextBox ID="BadPasswordTextBox" runat="server" Width="300px"></asp:TextBox>
    <asp:Label ID="MessageLabel" runat="server" CssClass="error"></asp:Label>
    <div style="margin-top: 8px;">
    <asp:LinkButton ID="SaveButton" runat="server" CssClass="stLink">Save</asp:LinkButton>&nbsp;|&nbsp;
    <asp:LinkButton ID="CancelButton" runat="server" CssClass="stLink" CausesValidation="false">Cancel</asp:LinkButton>
    </div>
    </div>
    </form>
</body>
</html>
