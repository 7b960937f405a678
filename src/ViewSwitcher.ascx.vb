' On each load, this control asks the friendly-URL resolver whether the current request is in the
' mobile view and records the current view name, its opposite and a link to switch to that
' opposite. Page_Load is the only code that writes the three properties, because their setters are
' private, so they hold nothing until it has run.
Imports System.Web
Imports Microsoft.AspNet.FriendlyUrls
Imports Microsoft.AspNet.FriendlyUrls.Resolvers

Public Class ViewSwitcher
    Inherits System.Web.UI.UserControl

    Private m_CurrentView As String
    Private m_AlternateView As String
    Private m_SwitchUrl As String

    Protected Property CurrentView As String
        Get
            Return m_CurrentView
        End Get
        Private Set(value As String)
            m_CurrentView = value
        End Set
    End Property

    Protected Property AlternateView As String
        Get
            Return m_AlternateView
        End Get
        Private Set(value As String)
            m_AlternateView = value
        End Set
    End Property

    Protected Property SwitchUrl As String
        Get
            Return m_SwitchUrl
        End Get
        Private Set(value As String)
            m_SwitchUrl = value
        End Set
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs)
        Dim isMobileView As Boolean = WebFormsFriendlyUrlResolver.IsMobileView(New HttpContextWrapper(Context))
        ' The two names are always opposites, so the switch link always leads to the view not
        ' being shown.
        CurrentView = If(isMobileView, "Mobile", "Desktop")
        AlternateView = If(isMobileView, "Desktop", "Mobile")

        ' The alternate view goes into the switch route as its view value.
        Dim url = GetRouteUrl(Constants.SwitchViewRouteName, New With {.view = AlternateView})
        ' Encoding keeps the page's own query string from merging into this one, so "/a?x=1&y=2"
        ' becomes "%2fa%3fx%3d1%26y%3d2".
        url += "?ReturnUrl=" + HttpUtility.UrlEncode(Request.RawUrl)
        SwitchUrl = url
    End Sub
End Class
