Imports System.Web
Imports System.Web.Routing
Imports Microsoft.AspNet.FriendlyUrls

Public Class Global_asax
    Inherits HttpApplication

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Registers the Friendly URLs routes at startup, so /Sample serves Sample.aspx.
        RouteTable.Routes.EnableFriendlyUrls()
    End Sub
End Class
