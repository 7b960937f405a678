Partial Public Class _Default
    Protected WithEvents UserNameTxt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents PasswordTxt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents EntrarBt As Global.System.Web.UI.WebControls.Button
    Protected WithEvents MensagemTxt As Global.System.Web.UI.WebControls.Label
End Class
