Option Strict On
Option Explicit On


Partial Public Class admin_passwordresetportal_badpasswords_add

    Protected WithEvents BadPasswordTextBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents MessageLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SaveButton As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents CancelButton As Global.System.Web.UI.WebControls.LinkButton

End Class
