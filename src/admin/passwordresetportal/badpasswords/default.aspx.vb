Imports PasswordState
Imports Telerik.Web.UI
Imports System.Web.UI

Partial Class admin_passwordresetportal_badpasswords_default
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        If Not Page.IsPostBack Then

            ' Check to ensure session variable is still active, otherwise return to login page
            QuerySessionStatus(Page.Request.Url.AbsolutePath)

            litHead.Text = System.Environment.NewLine & ReturnCSSStyling()

            ' Load Grid Settings
            GridSetting.LoadGridSettings("BadPasswords", Session("ScreenResolution"), RadGrid1)

            ' Check to ensure user has permissions
            If SecurityAdmin.QueryIfSecurityAdminRole("PR Bad Passwords") = False Then
                ' Passing True ends the response, so nothing below runs for users without the
                ' role.
                Response.Redirect("/error/nonsecurityadmin.aspx", True)
            End If

            ' Must be set before EnableDisableControls below, which reads this session value.
            Session("PRP_BadPasswordsDatabseType") = PasswordResetPortal.SystemSetting.GetBadPasswordsDatabaseType()

            BadPasswordsDatabase.SelectedValue = Session("PRP_BadPasswordsDatabseType")

            ' Enable/disable buttons accordingly
            EnableDisableControls()

            ' Disable the buttons here if this is a passive node
            If Session("PassiveNode") = True Then
                ' This runs after EnableDisableControls so it overrides the Add button it may have
                ' enabled; Import and Export are left as set there.
                GridActionsComboBox.Enabled = False
                AddButton.Enabled = False
                AddButton.OnClientClick = Nothing
                AddButton.CssClass = "stLink_Disabled"
            End If

        End If
    End Sub

    Protected Sub GridActionsComboBox_SelectedIndexChanged(sender As Object, e As RadComboBoxSelectedIndexChangedEventArgs) Handles GridActionsComboBox.SelectedIndexChanged

        Dim strPageSize As String = GridActionsComboBox.SelectedValue

        Select Case strPageSize

            ' "0" turns paging off, and 0 is also the page size saved.
            Case "0" ' No Paging
                RadGrid1.AllowPaging = False

            Case "Save"
                ' "Save" keeps the current page size, so the value saved below is the grid's own
                ' PageSize and CInt always gets a number.
                strPageSize = RadGrid1.PageSize

            Case Else
                RadGrid1.AllowPaging = True
                RadGrid1.PageSize = CInt(strPageSize)

        End Select

        ' Save Grid Settings
        GridSetting.SaveGridSettings("BadPasswords", Session("ScreenResolution"), RadGrid1, CInt(strPageSize))

        ' After a page-size change the old page index may lie past the last page, so start again
        ' at the first page.
        RadGrid1.CurrentPageIndex = 0
        RadGrid1.Rebind()

        ' Put the prompt back so the same action chosen twice still raises SelectedIndexChanged.
        GridActionsComboBox.SelectedValue = "Grid Layout Actions..."

        Dim msg As String = "displayPopupMessage('Grid Settings Successfully Saved.');"
        ScriptManager.RegisterStartupScript(Me, Me.GetType, "runJavaScript", msg, True)

    End Sub

    Protected Sub RadMenu1_ItemClick(sender As Object, e As RadMenuEventArgs)

        ' The item value holds fields joined by "¿"; the first one is the entry passed to the
        ' delete.
        Dim strArray() As String = e.Item.Value.Split("¿")

        Select Case e.Item.Text

            Case "Delete Bad Password"
                PasswordResetPortal.BadPassword.DeleteBadPassword(strArray(0))
                RadGrid1.Rebind()

        End Select

    End Sub
    Protected Sub RadGrid1_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles RadGrid1.NeedDataSource
        RadGrid1.DataSource = PasswordResetPortal.BadPassword.QueryBadPasswords_Admin(New String() {""})
    End Sub

    Protected Sub ExportButton_Click(sender As Object, e As EventArgs) Handles ExportButton.Click

        Dim usePaths As Boolean = False

        ' The export uses the same query as the grid, so it holds every entry whatever page is
        ' shown.
        Dim dt As DataTable = PasswordResetPortal.BadPassword.QueryBadPasswords_Admin(New String() {""})

        ' Export Result: c=Check, d=Datatable, ds=Dataset
        ' dt, ds = name of datatable or dataset to export.
        ' FileName = Name of the file to create, with any spaces removed
        ' ColumnList1 - 4 = Name of the columns to add to the export file. If setup, ColumnList1 must be the primary key column of the datatable
        ' ColumnTitlesList1 - 4 = Name to display on the export file. If left blank, the column name is used
        ' strWriter = HTP.Response.Output
        ' UsePaths = Use paths embedded in the datatable ie Folder column holds path of folders to be displayed in Excel. (Default = True)

        CreateCSVfile(usePaths, dt, "d", "", "", "", "", "", "", "", "", "", "", Response.Output, True, New String() {"BadPasswordID"})

    End Sub

    Protected Sub AddButton_Click(sender As Object, e As EventArgs) Handles AddButton.Click
        Response.Redirect("add.aspx")
    End Sub


    Private Sub ImportButton_Click(sender As Object, e As EventArgs) Handles ImportButton.Click
        Response.Redirect("import.aspx")
    End Sub

    Private Sub BadPasswordsDatabase_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BadPasswordsDatabase.SelectedIndexChanged
        ' Only "Bad Passwords" maps to False; any other selection maps to True.
        If BadPasswordsDatabase.SelectedValue = "Bad Passwords" Then
            PasswordResetPortal.SystemSetting.UpdateBadPasswordsDatabaseType(False)
        Else
            PasswordResetPortal.SystemSetting.UpdateBadPasswordsDatabaseType(True)
        End If

        ' Store the new choice before EnableDisableControls, which reads it from the session.
        Session("PRP_BadPasswordsDatabseType") = BadPasswordsDatabase.SelectedValue

        RadGrid1.Rebind()

        EnableDisableControls()

        If Session("PassiveNode") = True Then
            AddButton.Enabled = False
            AddButton.OnClientClick = Nothing
            AddButton.CssClass = "stLink_Disabled"
        End If

        Dim msg As String = "displayPopupMessage('Setting Successfully Saved.');"
        ScriptManager.RegisterStartupScript(Me, Me.GetType, "runJavaScript", msg, True)
    End Sub

    Public Sub EnableDisableControls()

        ' Any value other than "Bad Passwords", including an empty session, disables all three
        ' buttons.
        If Session("PRP_BadPasswordsDatabseType") = "Bad Passwords" Then
            AddButton.Enabled = True
            AddButton.OnClientClick = ""
            AddButton.CssClass = "stLink"
            ImportButton.Enabled = True
            ImportButton.OnClientClick = ""
            ImportButton.CssClass = "stLink"
            ExportButton.Enabled = True
            ExportButton.OnClientClick = ""
            ExportButton.CssClass = "stLink"
        Else
            AddButton.Enabled = False
            AddButton.OnClientClick = Nothing
            AddButton.CssClass = "stLink_Disabled"
            ImportButton.Enabled = False
            ImportButton.OnClientClick = Nothing
            ImportButton.CssClass = "stLink_Disabled"
            ExportButton.Enabled = False
            ExportButton.OnClientClick = Nothing
            ExportButton.CssClass = "stLink_Disabled"
        End If

    End Sub

End Class
