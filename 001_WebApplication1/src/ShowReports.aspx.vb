''' <summary>
''' Serves three fixed database reports (sales per order line, movies ordered in the last week, and
''' frequent customers) into one paged DataGrid. Each button handler calls its matching Get
''' function, which reads the shared connection string from application state, runs one fixed SELECT
''' and returns the filled DataSet. The handler saves that DataSet in ViewState under "Report", goes
''' back to the first page and binds the grid. Later page clicks rebind from that saved copy and do
''' not query again, so paging needs a report button to have bound the grid first.
''' </summary>
Public Class ShowReports
    Inherits System.Web.UI.Page

    Protected WithEvents CmdFrequentCustDetails As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' The single grid shared by all three reports, so each report replaces the previous one and
    ''' its page position.
    ''' </summary>
    Protected WithEvents dgAccountDetails As System.Web.UI.WebControls.DataGrid


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents CmdMoviesInDemand As System.Web.UI.WebControls.Button
    Protected WithEvents Image3 As System.Web.UI.WebControls.Image
    Protected WithEvents CmdSalesReport As System.Web.UI.WebControls.Button

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
    End Sub

    Public Function GetSalesReport() As DataSet
        Dim objConnection As SqlClient.SqlConnection
        Dim strConnection As String
        Dim objAdapter As SqlClient.SqlDataAdapter
        Dim results As New DataSet

        ' Application state holds the connection string that all three report functions read.
        strConnection = Application("strConnect")

        'Sales report
        'Displays pertinent movie data and display sales per movie
        Dim query As String = "SELECT Orders.OrderID, Orders.OrderDate, Movie.MovID, Movie.MovTitle, OrderDetail.Qty, (OrderDetail.Qty * Video.Price) as OrderValue"
        ' Each output row is one order detail line, and OrderValue is quantity times the video's
        ' price, so Qty 3 at Price 4.50 gives 13.50.
        query &= " FROM Orders INNER JOIN OrderDetail ON Orders.OrderID = OrderDetail.OrderID INNER JOIN Video ON OrderDetail.VideoID = Video.VideoID INNER JOIN Movie ON Video.MovID = Movie.MovID"

        objConnection = New SqlClient.SqlConnection(strConnection)
        objAdapter = New SqlClient.SqlDataAdapter(query, objConnection)

        ' Fill opens the closed connection itself, loads the rows into a new table in results and
        ' closes the connection again.
        objAdapter.Fill(results)

        Return results
    End Function

    Private Sub CmdSalesReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSalesReport.Click
        Dim objDataSet As DataSet
        objDataSet = GetSalesReport()
        ' The DataSet is kept in ViewState so dgAccountDetails_PageIndexChanged can page through
        ' this same report after a postback.
        ViewState("Report") = objDataSet
        ' A new report may have fewer pages than the page index left by the previous one, so the
        ' index goes back to the first page before binding.
        dgAccountDetails.CurrentPageIndex = 0
        dgAccountDetails.DataSource = objDataSet
        dgAccountDetails.DataBind()
    End Sub

    Private Sub CmdMoviesInDemand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdMoviesInDemand.Click
        Dim objDataSet As DataSet
        objDataSet = GetMoviesInDemand()
        ViewState("Report") = objDataSet
        dgAccountDetails.CurrentPageIndex = 0
        dgAccountDetails.DataSource = objDataSet
        dgAccountDetails.DataBind()
    End Sub

    Public Function GetMoviesInDemand() As DataSet
        Dim objConnection As SqlClient.SqlConnection
        Dim strConnection As String
        Dim objAdapter As SqlClient.SqlDataAdapter
        Dim results As New DataSet

        strConnection = Application("strConnect")

        'Movies in demand, gets pertinent movie data (category, director, producer) of movies ordered in the last week
        Dim query As String = "SELECT a.MovID as [Movie ID], a.MovTitle as [Movie Title], b.FirstName as [First Name], c. Name, a.Category, a.ReleaseYear FROM Movie a, Director b, Producer c WHERE MovID IN (select movid from Video where videoid in (select OrderDetail.VideoID from Orders, OrderDetail WHERE OrderDate > DateADD(day, -7, GetDate()) AND Orders.OrderID = OrderDetail.OrderID GROUP BY VideoID )) AND a.DirID = b.DirID AND a.ProdID = c.ProdID"

        ' The query above keeps movies whose videos appear in orders dated after the moment seven
        ' days before it runs, measured by the database server's clock. It joins each movie to its
        ' director and producer rows through their ID columns.
        objConnection = New SqlClient.SqlConnection(strConnection)
        objAdapter = New SqlClient.SqlDataAdapter(query, objConnection)

        objAdapter.Fill(results)

        Return results
    End Function
    Public Function GetCustomerDetails() As DataSet
        Dim objConnection As SqlClient.SqlConnection
        Dim strConnection As String
        Dim objAdapter As SqlClient.SqlDataAdapter
        Dim results As New DataSet

        strConnection = Application("strConnect")
        'Finds details of the most frequent buyers
        'Lists customers with more than five orders and shows details
        Dim query As String = "SELECT CustID as [Customer ID], FirstName as [First Name], LastName as [Last Name], Address, City, State, Zip, Phone, Email, DOB FROM Customer a WHERE ( (SELECT COUNT(*) FROM Orders WHERE a.CustID = Orders.CustID) > 5)"

        ' The correlated count must exceed 5, so a customer with exactly five orders is left out
        ' and one with six is listed.
        objConnection = New SqlClient.SqlConnection(strConnection)
        objAdapter = New SqlClient.SqlDataAdapter(query, objConnection)

        objAdapter.Fill(results)

        Return results
    End Function

    Private Sub CmdFrequentCustDetails_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdFrequentCustDetails.Click
        Dim objDataSet As DataSet
        objDataSet = GetCustomerDetails()
        ViewState("Report") = objDataSet
        dgAccountDetails.CurrentPageIndex = 0
        dgAccountDetails.DataSource = objDataSet
        dgAccountDetails.DataBind()
    End Sub

    Private Sub dgAccountDetails_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles dgAccountDetails.PageIndexChanged
        ' The grid supplies the requested page in NewPageIndex, and the index must be set before
        ' DataBind so the right slice of rows is shown.
        dgAccountDetails.CurrentPageIndex = e.NewPageIndex
        ' This rebinds from the report saved by the last button click, so the database is not
        ' queried again while paging.
        dgAccountDetails.DataSource = ViewState("Report")
        dgAccountDetails.DataBind()
    End Sub
End Class
