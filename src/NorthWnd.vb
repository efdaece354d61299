Imports System.Configuration
Imports System.Data.Common
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

''' <summary>
''' LINQ to SQL context of the Northwind database, on the connection NORTHWNDConnectionString.
''' </summary>
Public Class NorthWndDataContext
    Inherits DataContext

    ''' <summary>
    ''' The base DataContext receives a connection that is created here but not opened; LINQ to SQL
    ''' opens it when a query first runs.
    ''' </summary>
    Public Sub New()
        MyBase.New(OpenConnection())
    End Sub

    Private Shared Function OpenConnection() As DbConnection
        ' If the config has no NORTHWNDConnectionString entry, setting is Nothing and the next
        ' line throws.
        Dim setting = ConfigurationManager.ConnectionStrings("NORTHWNDConnectionString")
        ' The provider comes from config, so the same context can run on any registered ADO.NET
        ' provider.
        Dim connection = DbProviderFactories.GetFactory(setting.ProviderName).CreateConnection()
        connection.ConnectionString = setting.ConnectionString
        Return connection
    End Function

    Public ReadOnly Property Orders As Table(Of Order)
        Get
            ' Queries on this property reach the Orders table through the attribute mapping on
            ' Order.
            Return GetTable(Of Order)()
        End Get
    End Property
End Class

<Table(Name:="Orders")>
Public Class Order
    ''' <summary>
    ''' OrderID is the key that LINQ to SQL uses to track, update and delete rows. The nullable
    ''' columns below read NULL as Nothing.
    ''' </summary>
    <Column(IsPrimaryKey:=True)> Public Property OrderID As Integer
    <Column()> Public Property CustomerID As String
    <Column()> Public Property EmployeeID As Integer?
    <Column()> Public Property OrderDate As Date?
    <Column()> Public Property Freight As Decimal?
    <Column()> Public Property ShipCity As String
End Class
