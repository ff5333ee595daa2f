Option Strict On
Option Explicit On


Partial Public Class admin_passwordresetportal_badpasswords_import

    Protected WithEvents ImportFileUpload As Global.System.Web.UI.WebControls.FileUpload
    Protected WithEvents MessageLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImportButton As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents CancelButton As Global.System.Web.UI.WebControls.LinkButton

End Class
