Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.Owin

''' <summary>
''' Signs a user in with the page's name and password fields through the OWIN sign-in manager, with
''' no persistent cookie and no lockout. On success it stores the full name (else the e-mail) and
''' photo (else empty) in Session, then redirects to Formacao.aspx; on failure it shows an error
''' message.
''' </summary>
Public Class _Default
    Inherits System.Web.UI.Page

    Protected Sub EntrarBt_Click(sender As Object, e As EventArgs) Handles EntrarBt.Click
        Dim signInManager = Context.GetOwinContext().Get(Of ApplicationSignInManager)()
        If signInManager.PasswordSignIn(UserNameTxt.Text, PasswordTxt.Text, False, False) = SignInStatus.Success Then
            Dim user = signInManager.UserManager.FindByName(UserNameTxt.Text)
            Session("Logado") = "True"
            Session("UserNome") = If(user.FullName, user.Email)
            Session("UserPhoto") = If(user.Photo, "")
            Response.Redirect("~/Formacao.aspx")
        Else
            MensagemTxt.Text = "Utilizador ou palavra-passe inválidos!"
        End If
    End Sub
End Class
