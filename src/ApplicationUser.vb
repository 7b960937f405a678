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
    Public Property FullName As String
    ' Fotografia em base64, como a página a mostra
    Public Property Photo As String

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

Public Class ApplicationDbContext
    Inherits IdentityDbContext(Of ApplicationUser)

    Shared Sub New()
        ' O esquema acompanha a aplicação (App_Data): nada a criar nem a migrar
        Database.SetInitializer(Of ApplicationDbContext)(Nothing)
    End Sub

    Public Sub New()
        MyBase.New(My.Settings.TalvedexCon, throwIfV1Schema:=False)
    End Sub

    Public Shared Function Create() As ApplicationDbContext
        Return New ApplicationDbContext()
    End Function

    Protected Overrides Sub OnModelCreating(modelBuilder As DbModelBuilder)
        MyBase.OnModelCreating(modelBuilder)
        modelBuilder.Entity(Of ApplicationUser)().ToTable("users")
        modelBuilder.Entity(Of IdentityUserRole)().ToTable("UsersRole")
    End Sub
End Class
