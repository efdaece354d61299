' Stand-in for the Essential JS 1 grid, a client-side renderer that no registry here serves. The
' GridView base renders the bound rows as a table; a postback to the grid whose argument is JSON
' {"eventType":..., "data":{...}} raises the matching server edit event.
Imports System.Collections.Generic
Imports System.Web.Script.Serialization
Imports System.Web.UI.WebControls

Public Class Grid
    Inherits GridView

    Public Event ServerEditRow As EventHandler(Of GridEventArgs)
    Public Event ServerAddRow As EventHandler(Of GridEventArgs)
    Public Event ServerDeleteRow As EventHandler(Of GridEventArgs)

    Protected Overrides Sub RaisePostBackEvent(eventArgument As String)
        Dim args As New GridEventArgs With {.Arguments = New JavaScriptSerializer().Deserialize(Of Dictionary(Of String, Object))(eventArgument)}
        args.EventType = args.Arguments("eventType")
        Select Case args.EventType
            Case "endEdit" : RaiseEvent ServerEditRow(Me, args)
            Case "endAdd" : RaiseEvent ServerAddRow(Me, args)
            Case "endDelete" : RaiseEvent ServerDeleteRow(Me, args)
        End Select
    End Sub
End Class

Public Class GridEventArgs
    Inherits EventArgs

    Public Property EventType As String
    Public Property Arguments As Dictionary(Of String, Object)
End Class
