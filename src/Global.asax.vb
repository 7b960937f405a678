Imports System.Web.Routing
Imports Microsoft.AspNet.FriendlyUrls

''' <summary>
''' On application start, adds the friendly URL routes to the global route table.
''' </summary>
Public Class Global_asax
    Inherits HttpApplication

    Sub Application_Start(sender As Object, e As EventArgs)
        RouteTable.Routes.EnableFriendlyUrls()
    End Sub
End Class
