Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient
<WebService(Namespace:="http://tempuri.org/")> _
Public Class MyMoviesAccDet
    Inherits System.Web.Services.WebService

#Region " Web Services Designer Generated Code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Web Services Designer.
        InitializeComponent()

        'Add your own initialization code after the InitializeComponent() call

    End Sub

    'Required by the Web Services Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Services Designer
    'It can be modified using the Web Services Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    'Required by the Web Services Designer
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        'CODEGEN: This procedure is required by the Web Services Designer
        'Do not modify it using the code editor.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region
    'begin the populate Account Web Service
    <WebMethod()> Public Function GetMyAccount(ByVal CustomerID As String) As DataSet
        '----------------------------------------------------------------------------
        'Description: A function to retrieve the order IDs, dates, quantities and
        ' values of all orders placed by the selected customer
        'Inputs:      Variable of selected customer ID
        'Return:      Dataset of Order IDs, order dates, quantities and values for
        ' the customer
        '-----------------------------------------------------------------------------
        'declare a dataset, declare a connection, table and SqlDataAdapter that uses a SQL Select statement and connection
        Dim ds As New DataSet()
        Dim strConnect As String = Application("strConnect")
        Dim strSelect As String = "SELECT Orders.OrderID, Orders.OrderDate AS [Order Date], Orders.TotalQtyOrdered as [Total Quantity Ordered], Orders.OrderValue as [Order Value] FROM Orders WHERE orders.CustID = @CustomerID"
        Dim myConnect As New SqlClient.SqlConnection(strConnect)
        Dim da As New SqlClient.SqlDataAdapter(strSelect, myConnect)
        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@CustomerID", CustomerID))
        'fill the dataset from the dataadapter
        da.Fill(ds)
        'return the data
        Return ds
    End Function

    '----------------------------------------------------------------------------
    'Description: A function to retrieve the movie titles, quantity ordered, format
    ' and price of the items contained in the selected order
    'Inputs:      Variable of selected Order
    'Return:      Dataset of Movie Titles, Ordered Quantities, Formats and Prices for
    ' item ordered
    '----------------------------------------------------------------------------

    <WebMethod()> Public Function GetMyAccountDetails(ByVal OrderID As String) As DataSet
        'declare a dataset, declare a connection, table and SqlDataAdapter that uses a SQL Select statement and connection
        Dim ds1 As New DataSet()
        Dim strConnect As String = Application("strConnect")
        Dim strSelect As String = "SELECT Movie.MovTitle as [Movie Title], OrderDetail.VideoID, OrderDetail.Qty, Video.Format, Video.Price, Movie.MovID AS [Movie ID] FROM OrderDetail INNER JOIN Video ON OrderDetail.VideoID = Video.VideoID INNER JOIN Movie ON Video.MovID = Movie.MovID WHERE OrderDetail.OrderID = @OrderID"
        Dim myConnect As New SqlClient.SqlConnection(strConnect)
        Dim da As New SqlClient.SqlDataAdapter(strSelect, myConnect)
        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@OrderID", OrderID))
        'fill the dataset from the dataadapter
        da.Fill(ds1)
        'return the data

        Return ds1
    End Function

End Class
