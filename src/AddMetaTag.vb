Imports System.Web.UI.HtmlControls

''' <summary>
''' Adds a meta tag (Name, Content) to the page's head, such as the viewport of a mobile page.
''' </summary>
Public Class AddMetaTag
    Inherits System.Web.UI.Control

    Public Property Name As String
    Public Property Content As String

    Protected Overrides Sub OnLoad(e As EventArgs)
        Page.Header.Controls.Add(New HtmlMeta With {.Name = Name, .Content = Content})
    End Sub
End Class
