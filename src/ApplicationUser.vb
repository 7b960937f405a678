Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.EntityFramework
Imports Microsoft.AspNet.Identity.Owin
Imports Microsoft.Owin
Imports System.Data.Common
Imports System.Data.Entity
Imports System.Security.Claims
Imports System.Threading.Tasks

Public Class ApplicationUser
    Inherits IdentityUser
    Public Function GenerateUserIdentity(manager As ApplicationUserManager) As ClaimsIdentity
        ' observe que o authenticationType deve corresponder ao item definido em CookieAuthenticationOptions.AuthenticationType
        Dim userIdentity = manager.CreateIdentity(Me, DefaultAuthenticationTypes.ApplicationCookie)
        ' Adicionar declarações personalizadas de utilizador aqui
        Return userIdentity
    End Function

    Public Function GenerateUserIdentityAsync(manager As ApplicationUserManager) As Task(Of ClaimsIdentity)
        Return Task.FromResult(GenerateUserIdentity(manager))
    End Function
End Class
