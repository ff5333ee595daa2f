Imports PasswordState

Partial Class admin_passwordresetportal_badpasswords_import
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        ' Check to ensure session variable is still active, otherwise return to login page
        QuerySessionStatus(Page.Request.Url.AbsolutePath)

        ' Check to ensure user has permissions
        If SecurityAdmin.QueryIfSecurityAdminRole("PR Bad Passwords") = False Then
            Response.Redirect("/error/nonsecurityadmin.aspx", True)
        End If

    End Sub

    Protected Sub ImportButton_Click(sender As Object, e As EventArgs) Handles ImportButton.Click
        If Not ImportFileUpload.HasFile Then
            MessageLabel.Text = "Please choose a file to import."
            Exit Sub
        End If

        ' Each non-empty line of the file is one bad password.
        Dim lines() As String = New IO.StreamReader(ImportFileUpload.FileContent).ReadToEnd().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        For Each line As String In lines
            PasswordResetPortal.BadPassword.AddBadPassword(line)
        Next
        Response.Redirect("default.aspx")
    End Sub

    Protected Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Response.Redirect("default.aspx")
    End Sub

End Class
