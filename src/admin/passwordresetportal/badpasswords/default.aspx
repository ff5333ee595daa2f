<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="default.aspx.vb" Inherits="admin_passwordresetportal_badpasswords_default" ViewStateEncryptionMode="Always" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
<link href="~/App_Themes/stylesheet-8000.css" rel="stylesheet" type="text/css" />
<link href="~/App_Themes/Menu.Metro.css" rel="stylesheet" type="text/css" />
<script type="text/javascript" src="/App_JScript/jquery-1.12.4.min.js"></script>
<script type="text/javascript" src="/App_JScript/cs_library-8680.min.js"></script>
<title></title>
<asp:Literal ID="litHead" runat="server"></asp:Literal>
<telerik:RadCodeBlock runat="server">
			<link rel="stylesheet" type="text/css" href="<%=Telerik.Web.SkinRegistrar.GetWebResourceUrl(Page, GetType(Telerik.Web.UI.RadGrid), "Telerik.Web.UI.Skins.Metro.Common.radActionsSprite.png")%>" />
	</telerik:RadCodeBlock>
<telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">
<script type="text/javascript" language="javascript">

    function onGridMenuClicked(sender, eventArgs) {
        var item = eventArgs.get_item();

        // ¿ is used so we can extract multiple values
        // Arg(0) = BadPasswordID

        if (item.get_text() == 'Delete Bad Password') {
            var alertMessage = "Are you sure you want to delete the Bad Password?";
            var proceed = confirm(alertMessage);
            if (!proceed) {
                eventArgs.set_cancel(true);
                sender.findItemByValue("RootMenu").close();
            }
            else
                displayPopupMessage('Bad Password Successfully Deleted');
        }
    }

    //We have to cancel Ajax if the user clicks on the ExportButton, due to the error below (remember to include the ClientEvents for RadAjaxManager, and the AjaxUpdateControl as well):
    //Sys.WebForms.PageRequestManagerParserErrorException: The message received from the server could not be parsed. Common causes for this error are when the response is modified by calls to Response.Write(), response filters, HttpModules, or server trace is enabled.
    function onRequestStart(sender, args) {

        if (args.get_eventTarget().indexOf("ExportButton") >= 0) {
            args.set_enableAjax(false);
        }

    }

    function GridActionsIndexChanging(sender, eventArgs) {
        var numberRecords = eventArgs.get_item().get_value()

        if (numberRecords == '0') {
            var alertMessage = "Are you sure you want to display All Records - this could cause slow page loading times depending on how many records there are to display?";
            var proceed = confirm(alertMessage);
            if (!proceed)
                eventArgs.set_cancel(true);
        }
    }
</script>
</telerik:RadCodeBlock>
</head>
<body>
    <form id="form1" runat="server">
     <telerik:RadScriptManager ID="RadScriptManager1" runat="server" AsyncPostBackTimeout="3600"></telerik:RadScriptManager>
    <telerik:RadAjaxManager ID="RadAjaxManager1" AsyncPostBackTimeout="3600" runat="server" ClientEvents-OnRequestStart="onRequestStart">
        <AjaxSettings>
           <telerik:AjaxSetting AjaxControlID="RadGrid1">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="RadGrid1" />
                </UpdatedControls>
            </telerik:AjaxSetting>
            <telerik:AjaxSetting AjaxControlID="ExportButton">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="RadGrid1" />
                </UpdatedControls>
            </telerik:AjaxSetting>
        </AjaxSettings> 
    </telerik:RadAjaxManager>
    <div id="outerPageContainer" class="outerPageContainer">
        <telerik:RadAjaxPanel ID="MainPanel" runat="server" Width="100%" Height="100%" CssClass="mainPanel">
        <div id="innerPageContainer" class="innerPageContainer" style="overflow: visible;">
            <div id="paddingContainer" class="paddingContainer">
     <div class="title"><asp:Image ID="Image2" runat="server" ImageUrl="~/images/black-bad-passwords-16.png" ImageAlign="Baseline" />&nbsp;Bad Passwords</div> 
    <div class="line" style="width: 170px;"></div> 
    Please select which type of Bad Passwords database you would like to use to prevent users from using specific passwords.    
    <br /><br />

    <fieldset style="width: 500px;">
        <legend>Bad Passwords Database</legend>
        <div style="padding-top: 15px; padding-left: 5px;">

        <asp:RadioButtonList runat="server" ID="BadPasswordsDatabase" RepeatDirection="Horizontal" AutoPostBack="true" style="float: left;">
            <asp:ListItem Value="Bad Passwords" Selected="True" Text="Custom Database Below"></asp:ListItem>
            <asp:ListItem Value="Pwned" Text="Have I Been Pwned API"></asp:ListItem>
        </asp:RadioButtonList>

        <br /><br />
            </div>
        </fieldset>
    <br /><br />
     <telerik:RadGrid ID="RadGrid1" runat="server" AllowPaging="True" AllowSorting="True" AllowFilteringByColumn="true" Skin="Metro" AutoGenerateColumns="False" AllowColumnResize="True" PageSize="10" ShowStatusBar="True" EnableLinqExpressions="false">
        <MasterTableView DataKeyNames="BadPasswordID" ClientDataKeyNames="BadPasswordID" PagerStyle-Mode="Advanced">
            <Columns>
                                
                <telerik:GridTemplateColumn DataField="BadPasswordID" UniqueName="BadPasswordID" SortExpression="BadPasswordID" HeaderText="BadPasswordID" DataType="System.Int16" Visible="false">
                    <ItemTemplate><%#Eval("BadPasswordID")%></ItemTemplate>
                    <ItemStyle />
                </telerik:GridTemplateColumn>
                
                <telerik:GridTemplateColumn UniqueName="ActionsColumn" HeaderText="Actions" AllowFiltering="false" >
                    <ItemTemplate>
        <telerik:RadMenu ID="RadMenu1" OnItemClick="RadMenu1_ItemClick" Skin="Metro" runat="server" style="padding-left: 15px; z-index: 10;" OnClientItemClicking="onGridMenuClicked" BorderColor="Transparent" BackColor="Transparent" ForeColor="Transparent" ClickToOpen="true" ExpandAnimation-Duration="1" CollapseAnimation-Duration="1" Value="RootMenu">
                            <Items>
                                <telerik:RadMenuItem GroupSettings-OffsetY="2" GroupSettings-OffsetX="1" PostBack="false" style="height:18px; margin-top: -2px; cursor: pointer;" ImageUrl="~/images/action3.png" HoveredImageUrl="~/images/action3_hover.png" ExpandedImageUrl="~/images/action3_expanded.png">
                                    <Items>
                                        <telerik:RadMenuItem runat="server" FocusedCssClass="BaseColor" Text="Delete Bad Password" Value='<%# Eval("BadPasswordID") %>' ImageUrl="~/images/black-delete-16.png" style="cursor: pointer;"></telerik:RadMenuItem>
                                    </Items>
                                </telerik:RadMenuItem>
                            </Items>
                        </telerik:RadMenu>
                    </ItemTemplate>
                    <HeaderStyle HorizontalAlign="Center" Width="60px" />
                    <ItemStyle Width="60px" HorizontalAlign="Left" />
                </telerik:GridTemplateColumn>

                <telerik:GridTemplateColumn UniqueName="BadPassword" DataField="BadPassword" SortExpression="BadPassword" HeaderText="Password" FilterControlWidth="300" AutoPostBackOnFilter="true" CurrentFilterFunction="Contains">
					<ItemTemplate>
            <%# IIF(HttpUtility.HtmlEncode(DataBinder.Eval(Container.DataItem, "BadPassword").toString) = "", "&nbsp;", HttpUtility.HtmlEncode(Eval("BadPassword").ToString))%>
            </ItemTemplate>
                    <HeaderStyle HorizontalAlign="Left" />
                    <ItemStyle HorizontalAlign="Left" />
                </telerik:GridTemplateColumn>
                
            </Columns>      
        </MasterTableView>
        <GroupingSettings CaseSensitive="false" />
        <ClientSettings AllowColumnsReorder="true" ReorderColumnsOnClient="false" ColumnsReorderMethod="Reorder" EnableRowHoverStyle="true"> 
            <Selecting AllowRowSelect="false" />
            <Resizing AllowResizeToFit="true" AllowColumnResize="True" AllowRowResize="false" ResizeGridOnColumnResize="false" ClipCellContentOnResize="false" EnableRealTimeResize="false" /> 
        </ClientSettings>   
        <FilterMenu Skin="Metro" EnableTheming="True">
			<CollapseAnimation Type="OutQuint" Duration="200"></CollapseAnimation>
	    </FilterMenu>
    </telerik:RadGrid>
    <div style="margin-top: 8px;">
    <asp:LinkButton ID="AddButton" runat="server" CssClass="stLink" CausesValidation="false" ToolTip="Add a new Bad Password">Add</asp:LinkButton>&nbsp;|&nbsp;
    <asp:LinkButton ID="ImportButton" runat="server" CssClass="stLink" CausesValidation="false">Import</asp:LinkButton>&nbsp;|&nbsp;
    <asp:LinkButton ID="ExportButton" runat="server" CssClass="stLink" CausesValidation="false">Export</asp:LinkButton>&nbsp;|&nbsp;
    <div id="GridActions" runat="server" style="display:inline;">
        <telerik:RadComboBox ID="GridActionsComboBox" runat="server" Skin="Metro" Width="160px" AutoPostBack="true" OnClientSelectedIndexChanging="GridActionsIndexChanging">
            <Items>
                <telerik:RadComboBoxItem Text="Grid Layout Actions..." Font-Italic="True" />
                <telerik:RadComboBoxItem Text="Save Grid Layout" Value="Save" ImageUrl="/images/black-save-16.png" />
                <telerik:RadComboBoxItem Text="Reset to 10 Records" Value="10" ImageUrl="/images/black-bars-10-16.png" />
                <telerik:RadComboBoxItem Text="Reset to 20 Records" Value="20" ImageUrl="/images/black-bars-20-16.png" />
                <telerik:RadComboBoxItem Text="Reset to 30 Records" Value="30" ImageUrl="/images/black-bars-30-16.png" />
                <telerik:RadComboBoxItem Text="Reset to 40 Records" Value="40" ImageUrl="/images/black-bars-40-16.png" />
                <telerik:RadComboBoxItem Text="Reset to 50 Records" Value="50" ImageUrl="/images/black-bars-50-16.png" />
                <telerik:RadComboBoxItem Text="Reset to All Records" Value="0" ImageUrl="/images/black-bars-all-16.png" />
            </Items>
        </telerik:RadComboBox>
    </div>
    </div>
    </div>
    </div>
    </telerik:RadAjaxPanel>
    </div>
    

    </form>
</body>
</html>
