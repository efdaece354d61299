' Stand-in for the Friendly URLs library, which no registry here serves: /Name serves ~/Name.aspx,
' in the mobile view under ~/Site.Mobile.Master, and the switch-view route keeps the chosen view
' in a cookie.
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.Compilation
Imports System.Web.Routing
Imports System.Web.UI
Imports Microsoft.AspNet.FriendlyUrls.Resolvers

Public Module FriendlyUrlsExtensions
    Friend Const ViewCookie As String = "__FriendlyUrls_View"

    <Extension()>
    Public Sub EnableFriendlyUrls(routes As RouteCollection)
        routes.Add("AspNet.FriendlyUrls.SwitchView", New Route("__FriendlyUrls_SwitchView/{view}", New SwitchViewRouteHandler()))
        ' This stub routes only single-segment paths, each to the page of that name. The real
        ' library also maps folder paths and hands extra segments to the page.
        routes.Add(New Route("{name}", New RouteValueDictionary(New With {.name = "Default"}), New PageRouteHandler()))
    End Sub

    Private Class PageRouteHandler
        Implements IRouteHandler

        Public Function GetHttpHandler(requestContext As RequestContext) As IHttpHandler Implements IRouteHandler.GetHttpHandler
            Dim page = DirectCast(BuildManager.CreateInstanceFromVirtualPath("~/" & requestContext.RouteData.Values("name") & ".aspx", GetType(Page)), Page)
            If WebFormsFriendlyUrlResolver.IsMobileView(requestContext.HttpContext) Then
                AddHandler page.PreInit, Sub() If page.MasterPageFile IsNot Nothing Then page.MasterPageFile = "~/Site.Mobile.Master"
            End If
            Return page
        End Function
    End Class

    Private Class SwitchViewRouteHandler
        Implements IRouteHandler, IHttpHandler

        Public Function GetHttpHandler(requestContext As RequestContext) As IHttpHandler Implements IRouteHandler.GetHttpHandler
            Return Me
        End Function

        Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable

        Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
            context.Response.Cookies.Set(New HttpCookie(ViewCookie, context.Request.RequestContext.RouteData.Values("view")))
            context.Response.Redirect(If(context.Request.QueryString("ReturnUrl"), "~/"))
        End Sub
    End Class
End Module

Namespace Resolvers
    Public Class WebFormsFriendlyUrlResolver
        Public Shared Function IsMobileView(httpContext As HttpContextBase) As Boolean
            Dim view = httpContext.Request.Cookies(ViewCookie)
            Return If(view Is Nothing, httpContext.Request.Browser.IsMobileDevice, view.Value = "Mobile")
        End Function
    End Class
End Namespace
