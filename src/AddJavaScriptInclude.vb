''' <summary>
''' Adds a script include (Src) to the page.
''' </summary>
Public Class AddJavaScriptInclude
    Inherits System.Web.UI.Control

    Public Property Src As String

    Protected Overrides Sub OnLoad(e As EventArgs)
        Page.ClientScript.RegisterClientScriptInclude(Src, ResolveClientUrl(Src))
    End Sub
End Class
