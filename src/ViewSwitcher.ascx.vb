' Finds out whether the request is in the mobile or desktop view and builds a link that switches
' to the other view. Page_Load sets all three properties, whose setters are private.
Imports Microsoft.AspNet.FriendlyUrls
Imports Microsoft.AspNet.FriendlyUrls.Resolvers
Imports System
Imports System.Web
Imports System.Web.UI

Public Class ViewSwitcher
    Inherits System.Web.UI.UserControl

    Protected Property CurrentView As String
        Get
            Return m_CurrentView
        End Get
        Private Set(value As String)
            m_CurrentView = value
        End Set
    End Property
    Private m_CurrentView As String

    Protected Property AlternateView As String
        Get
            Return m_AlternateView
        End Get
        Private Set(value As String)
            m_AlternateView = value
        End Set
    End Property
    Private m_AlternateView As String

    Protected Property SwitchUrl As String
        Get
            Return m_SwitchUrl
        End Get
        Private Set(value As String)
            m_SwitchUrl = value
        End Set
    End Property
    Private m_SwitchUrl As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim isMobile As Boolean = WebFormsFriendlyUrlResolver.IsMobileView(New HttpContextWrapper(Context))
        CurrentView = If(isMobile, "Mobile", "Desktop")
        AlternateView = If(isMobile, "Desktop", "Mobile")
        ' Example: a desktop request for /Sample.aspx gets the switch route for view Mobile
        ' followed by ?ReturnUrl=%2fSample.aspx, so the switch can return to the same page.
        Dim url = GetRouteUrl("AspNet.FriendlyUrls.SwitchView", New With {.view = AlternateView})
        ' Append the return url
        url &= "?ReturnUrl=" & HttpUtility.UrlEncode(Request.RawUrl)
        SwitchUrl = url
    End Sub
End Class
