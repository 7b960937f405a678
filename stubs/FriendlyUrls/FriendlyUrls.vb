' Stand-in for Microsoft.AspNet.FriendlyUrls, which NuGet doesn't serve here: only what AppFormacao calls.
Imports System.Web
Imports System.Web.Routing

Public NotInheritable Class Constants
    Public Const SwitchViewRouteName As String = "FriendlyUrls.SwitchView"
    Friend Const ViewCookieName As String = "FriendlyUrls.View"
End Class

Public Module FriendlyUrlsRouteExtensions
    ''' <summary>Adds the switch-view route that ViewSwitcher's link asks for by name.</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub EnableFriendlyUrls(routes As RouteCollection)
        routes.Add(Constants.SwitchViewRouteName, New Route("__FriendlyUrls_SwitchView/{view}", New SwitchViewHandler()))
    End Sub
End Module

''' <summary>Remembers the chosen view and sends the user back to ReturnUrl.</summary>
Friend Class SwitchViewHandler
    Implements IRouteHandler, IHttpHandler

    Public ReadOnly Property IsReusable As Boolean = True Implements IHttpHandler.IsReusable

    Public Function GetHttpHandler(requestContext As RequestContext) As IHttpHandler Implements IRouteHandler.GetHttpHandler
        Return Me
    End Function

    Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
        context.Response.Cookies.Add(New HttpCookie(Constants.ViewCookieName, context.Request.RequestContext.RouteData.Values("view")))
        context.Response.Redirect(context.Request.QueryString("ReturnUrl"))
    End Sub
End Class

''' <summary>Plain stand-in: renders nothing.</summary>
Public Class MobileNavigationManager
    Inherits System.Web.UI.Control
End Class

Namespace Resolvers
    Public NotInheritable Class WebFormsFriendlyUrlResolver
        ''' <summary>The view that the user chose, else whether the browser is a mobile one.</summary>
        Public Shared Function IsMobileView(httpContext As HttpContextBase) As Boolean
            Dim chosen = httpContext.Request.Cookies(Constants.ViewCookieName)
            Return If(chosen Is Nothing, httpContext.Request.Browser.IsMobileDevice, chosen.Value = "Mobile")
        End Function
    End Class
End Namespace
