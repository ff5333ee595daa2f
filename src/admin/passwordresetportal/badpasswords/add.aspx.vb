Imports PasswordState

Partial Class admin_passwordresetportal_badpasswords_add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, postbacks included, so the session and role checks happen before
    ''' SaveButton_Click can run.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        ' Check to ensure session variable is still active, otherwise return to login page
        QuerySessionStatus(Page.Request.Url.AbsolutePath)

        ' Check to ensure user has permissions
        If SecurityAdmin.QueryIfSecurityAdminRole("PR Bad Passwords") = False Then
            ' Ending the response here means no event handler of the page runs for a user without
            ' the role.
            Response.Redirect("/error/nonsecurityadmin.aspx", True)
        End If

    End Sub

    Protected Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
        ' Only an empty box is refused; spaces and duplicates go to AddBadPassword as typed.
        If BadPasswordTextBox.Text = "" Then
            MessageLabel.Text = "Please enter a Bad Password."
            Exit Sub
        End If

        PasswordResetPortal.BadPassword.AddBadPassword(BadPasswordTextBox.Text)
        ' Going back to the list after the insert means a browser refresh does not post the form
        ' again.
        Response.Redirect("default.aspx")
    End Sub

    Protected Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Response.Redirect("default.aspx")
    End Sub

End Class
