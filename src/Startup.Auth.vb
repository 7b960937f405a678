Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.Owin
Imports Microsoft.Owin
Imports Microsoft.Owin.Security
Imports Microsoft.Owin.Security.Cookies
Imports Owin

Public Class Startup
    ' Para obter mais informações sobre a configuração de Autenticação, visite http://go.microsoft.com/fwlink/?LinkId=301864
    Public Sub ConfigureAuth(app As IAppBuilder)
        ' Configure o contexto de base de dados e o gestor de utilizador para usar uma instância única por pedido
        app.CreatePerOwinContext(AddressOf ApplicationDbContext.Create)
        app.CreatePerOwinContext(Of ApplicationUserManager)(AddressOf ApplicationUserManager.Create)
        app.CreatePerOwinContext(Of ApplicationSignInManager)(AddressOf ApplicationSignInManager.Create)

        ' Active a aplicação a armazenar as informações de entrada do utilizador usando um Cookie como a outras aplicações
        ' Configurar Cookie de Autenticação
        app.UseCookieAuthentication(New CookieAuthenticationOptions() With {
            .AuthenticationType = DefaultAuthenticationTypes.ApplicationCookie,
            .LoginPath = New PathString("/Account/Login"),
            .Provider = New CookieAuthenticationProvider() With {.OnValidateIdentity = SecurityStampValidator.OnValidateIdentity(Of ApplicationUserManager, ApplicationUser)(TimeSpan.FromMinutes(30), Function(manager, user) user.GenerateUserIdentityAsync(manager))}
            })
        ' Use o Cookie de Autenticação para armazenar informações de entrada do utilizador de terceiros
        app.UseExternalSignInCookie(DefaultAuthenticationTypes.ExternalCookie)
        ' permite que a aplicação verifique a segunda etapa do processo de verificação de dois fatores
        app.UseTwoFactorSignInCookie(DefaultAuthenticationTypes.TwoFactorCookie, TimeSpan.FromMinutes(5))
        ' Permite que uma aplicação lembre a segunda etapa da verificação feita com dois fatores a partir de um dispositivo
        app.UseTwoFactorRememberBrowserCookie(DefaultAuthenticationTypes.TwoFactorRememberBrowserCookie)
    End Sub
    Public Sub Configuration(app As IAppBuilder)

        ConfigureAuth(app)
    End Sub
End Class
