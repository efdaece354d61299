' Runs a grid of orders that is built once and then kept in ViewState. On the first request,
' BindDataSource creates 48 sample orders, saves them and binds them to Grid. Each later add, edit
' or delete event goes through EditAction, which reads the list back, changes it, saves it and
' rebinds. The shared Data web method is separate: it pages rows from a data context into a
' DataResult.
Imports System.Web.Script.Services
Imports System.Web.Services
Public Class Sample
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Only BindDataSource fills this field; later postbacks work on the copy kept in ViewState
    ''' instead.
    ''' </summary>
    Dim order As New List(Of Orders)

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Rebuilding on a postback would overwrite the saved list before the grid events read it,
        ' which would lose earlier edits.
        If Not IsPostBack Then
            BindDataSource()
        End If
    End Sub
    <WebMethod(), ScriptMethod(ResponseFormat:=ResponseFormat.Json)>
    Public Shared Function Data(skip As Integer, take As Integer) As Object

        ' Skip and Take the dataSource for paging

        Dim orderData As List(Of Order) = New NorthWndDataContext().Orders.ToList
        Dim gridData = New DataResult()

        ' Example: skip 12, take 12 returns the 13th to 24th orders, while count stays the full
        ' total so the grid can work out how many pages there are.
        gridData.result = orderData.Skip(skip).Take(take)
        gridData.count = orderData.Count

        Return gridData
    End Function

    ''' <summary>
    ''' Builds 8 batches of 6 orders. In the second pass, recordId is 10006, so it adds orders 10007
    ''' to 10012 with employees 7 to 12, and no ID repeats.
    ''' </summary>
    Private Sub BindDataSource()

        Dim recordId As Integer = 10000
        Dim employeeId As Integer = 0
        For j As Integer = 1 To 8

            order.Add(New Orders(recordId + 1, "VINET", employeeId + 1, 32.38, New DateTime(2014, 12, 25), "Reims"))
            order.Add(New Orders(recordId + 2, "TOMSP", employeeId + 2, 11.61, New DateTime(2014, 12, 21), "Munster"))
            order.Add(New Orders(recordId + 3, "ANATER", employeeId + 3, 45.34, New DateTime(2014, 10, 18), "Berlin"))
            order.Add(New Orders(recordId + 4, "ALFKI", employeeId + 4, 37.28, New DateTime(2014, 11, 23), "Mexico"))
            order.Add(New Orders(recordId + 5, "FRGYE", employeeId + 5, 67, New DateTime(2014, 5, 5), "Colchester"))
            order.Add(New Orders(recordId + 6, "JGERT", employeeId + 6, 23.32, New DateTime(2014, 10, 18), "Newyork"))

            recordId += 6
            employeeId += 6
        Next

        Me.ViewState("DataSource") = order
        Grid.DataSource = order
        Grid.DataBind()

    End Sub

    ''' <summary>
    ''' All three grid handlers pass the event type and the row's "data" argument to EditAction,
    ''' which chooses the action from the type.
    ''' </summary>
    Protected Sub EditEvents_ServerEditRow(ByVal sender As Object, ByVal e As Syncfusion.JavaScript.Web.GridEventArgs)
        EditAction(e.EventType, e.Arguments("data"))
    End Sub

    Protected Sub EditEvents_ServerAddRow(ByVal sender As Object, ByVal e As Syncfusion.JavaScript.Web.GridEventArgs)
        EditAction(e.EventType, e.Arguments("data"))
    End Sub
    Protected Sub EditEvents_ServerDeleteRow(ByVal sender As Object, ByVal e As Syncfusion.JavaScript.Web.GridEventArgs)
        EditAction(e.EventType, e.Arguments("data"))
    End Sub
    ''' <summary>
    ''' Needs the list saved by BindDataSource and a string-keyed dictionary of field values. Any
    ''' other event type just saves and rebinds the list unchanged.
    ''' </summary>
    Protected Sub EditAction(eventType As String, record As Object)
        'Save to the View state
        Dim dsource As List(Of Orders) = TryCast(Me.ViewState("DataSource"), List(Of Orders))
        Dim arg As Dictionary(Of String, Object) = TryCast(record, Dictionary(Of String, Object))

        If eventType = "endEdit" Then
            ' A matched order is the same object that dsource holds, so setting its properties
            ' changes the list without reinserting it.
            Dim bndedit As Orders = If(dsource.Where(Function(p) p.OrderID = Convert.ToInt32(arg("OrderID"))).FirstOrDefault(), New Orders())
            ' Keys other than the five handled are ignored, and OrderDate is never set, so an
            ' edited order keeps its date.
            For Each entry In arg
                ' The record is found by OrderID before the loop, so the keys may come in any
                ' order. If no record matches, the fields go to a placeholder object and the list
                ' stays as it was.
                If entry.Key = "OrderID" Then
                    bndedit.OrderID = Convert.ToInt32(entry.Value)
                ElseIf entry.Key = "CustomerID" Then
                    bndedit.CustomerID = Convert.ToString(entry.Value)
                ElseIf entry.Key = "EmployeeID" Then
                    bndedit.EmployeeID = Convert.ToInt32(entry.Value)
                ElseIf entry.Key = "Freight" Then
                    bndedit.Freight = Convert.ToDouble(entry.Value)
                ElseIf entry.Key = "ShipCity" Then
                    bndedit.ShipCity = Convert.ToString(entry.Value)
                End If
            Next
        ElseIf eventType = "endAdd" Then
            ' Fields missing from the posted data keep their defaults: 0, Nothing or the minimum
            ' Date.
            Dim bndAdd As New Orders()
            For Each entry In arg
                If entry.Key = "OrderID" Then
                    bndAdd.OrderID = Convert.ToInt32(entry.Value)
                ElseIf entry.Key = "CustomerID" Then
                    bndAdd.CustomerID = Convert.ToString(entry.Value)
                ElseIf entry.Key = "EmployeeID" Then
                    bndAdd.EmployeeID = Convert.ToInt32(entry.Value)
                ElseIf entry.Key = "Freight" Then
                    bndAdd.Freight = Convert.ToDouble(entry.Value)
                ElseIf entry.Key = "ShipCity" Then
                    bndAdd.ShipCity = Convert.ToString(entry.Value)
                End If
            Next
            ' Index 0 makes the new order the first grid row after rebinding.
            dsource.Insert(0, bndAdd)
        ElseIf eventType = "endDelete" Then
            ' If no order has the posted ID, rcd is Nothing, Remove finds nothing to take out, and
            ' the list is unchanged.
            For Each entry In arg
                If entry.Key = "OrderID" Then
                    Dim rcd As Orders = dsource.Where(Function(p) p.OrderID = CInt(entry.Value)).FirstOrDefault()
                    dsource.Remove(rcd)
                End If
            Next
        End If

        ' Saving the list back keeps the change for the next postback, and rebinding shows it.
        Me.ViewState("DataSource") = dsource
        Grid.DataSource = dsource
        Grid.DataBind()
    End Sub
    Public Class DataResult
        Public Property result As IEnumerable(Of Order)
        Public Property count As Integer
    End Class
    ''' <summary>
    ''' Required because lists of Orders are stored in ViewState, which serializes them.
    ''' </summary>
    <Serializable()>
    Public Class Orders
        Private m_OrderID As Int32
        Public Property OrderID() As Int32
            Get
                Return m_OrderID
            End Get
            Set(value As Int32)
                m_OrderID = value
            End Set
        End Property
        Private m_CustomerID As String
        Public Property CustomerID() As String
            Get
                Return m_CustomerID
            End Get
            Set(value As String)
                m_CustomerID = value
            End Set
        End Property
        Private m_EmployeeID As Int32
        Public Property EmployeeID() As Int32
            Get
                Return m_EmployeeID
            End Get
            Set(value As Int32)
                m_EmployeeID = value
            End Set
        End Property
        Private m_Freight As Double
        Public Property Freight() As Double
            Get
                Return m_Freight
            End Get
            Set(value As Double)
                m_Freight = value
            End Set
        End Property
        Private m_OrderDate As Date
        Public Property OrderDate() As Date
            Get
                Return m_OrderDate
            End Get
            Set(value As Date)
                m_OrderDate = value
            End Set
        End Property
        Private m_ShipCity As String
        Public Property ShipCity() As String
            Get
                Return m_ShipCity
            End Get
            Set(value As String)
                m_ShipCity = value
            End Set
        End Property

        Public Sub New()

        End Sub
        Public Sub New(ByVal orderId As Integer, ByVal customerId As String, ByVal empId As Integer, ByVal freight As Double, ByVal orderDate As DateTime, ByVal shipCity As String)
            Me.OrderID = orderId
            Me.CustomerID = customerId
            Me.EmployeeID = empId
            Me.Freight = freight
            Me.OrderDate = orderDate
            Me.ShipCity = shipCity
        End Sub

    End Class
End Class
