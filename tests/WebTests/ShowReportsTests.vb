''' <summary>
''' The three reports of the real ShowReports page class against the SQL Server stand-in, with
''' rows made for each rule: a movie ordered only long ago beside one ordered this week, and a
''' customer with five orders beside one with six.
''' </summary>
Public Class ShowReportsTests
    Implements IClassFixture(Of ShowReportsTests.ReportRows)

    ''' <summary>
    ''' xUnit builds this once for the class through IClassFixture and hands it to each test's
    ''' constructor, so every test sees the same rows.
    ''' </summary>
    Public Class ReportRows
        Public ReadOnly RecentMovie, OldMovie, FiveOrders, SixOrders, RecentOrder As String

        Public Sub New()
            ' Each NextId is read just after the previous insert. Reading two ids before inserting
            ' would give the same id twice.
            RecentMovie = AddPagesTests.NextId("M", "MovID", "Movie")
            PageClient.Scalar("insert into Movie values (@p0, 'Report Recent', 'D0001', 'P0001', 90, 'x', 'Drama', 2020)", RecentMovie)
            OldMovie = AddPagesTests.NextId("M", "MovID", "Movie")
            PageClient.Scalar("insert into Movie values (@p0, 'Report Old', 'D0001', 'P0001', 90, 'x', 'Drama', 2020)", OldMovie)
            Dim recentVideo As String = AddPagesTests.NextId("V", "VideoID", "Video")
            PageClient.Scalar("insert into Video values (@p0, @p1, 'DVD', 4.50)", recentVideo, RecentMovie)
            Dim oldVideo As String = AddPagesTests.NextId("V", "VideoID", "Video")
            PageClient.Scalar("insert into Video values (@p0, @p1, 'DVD', 2.00)", oldVideo, OldMovie)
            FiveOrders = AddPagesTests.NextId("C", "CustID", "Customer")
            PageClient.Scalar("insert into Customer values (@p0, 'Five', 'Fay', 'a', 'b', 'c', '1', '2', 'e', '1980-01-01', '4111', '2030-01-01')", FiveOrders)
            SixOrders = AddPagesTests.NextId("C", "CustID", "Customer")
            PageClient.Scalar("insert into Customer values (@p0, 'Six', 'Sid', 'a', 'b', 'c', '1', '2', 'e', '1980-01-01', '4111', '2030-01-01')", SixOrders)
            ' Orders 1 to 5 go to FiveOrders and orders 6 to 11 go to SixOrders, which gives five
            ' orders and six orders.
            For i As Integer = 1 To 11
                Dim order As String = AddPagesTests.NextId("O", "OrderID", "Orders")
                If i = 1 Then RecentOrder = order
                ' The first order is this week's; the rest are a month old.
                PageClient.Scalar("insert into Orders values (@p0, DateADD(day, @p1, GetDate()), @p2, 3, 13.50)", order, If(i = 1, -1, -30), If(i <= 5, FiveOrders, SixOrders))
                ' The recent order has 3 copies of the 4.50 video, which is 13.50. Every old order
                ' is of the old movie only.
                PageClient.Scalar("insert into OrderDetail values (@p0, @p1, 3)", order, If(i = 1, recentVideo, oldVideo))
            Next
        End Sub
    End Class

    Private ReadOnly rows As ReportRows
    Private ReadOnly page As WebApplication1.ShowReports

    Public Sub New(ByVal rows As ReportRows)
        Me.rows = rows
        ' The page reads its connection string from the application state that the site hands it.
        Dim state As System.Web.HttpApplicationState = New System.Web.HttpContext(New System.Web.HttpRequest("", PageClient.Site, ""), New System.Web.HttpResponse(IO.TextWriter.Null)).Application
        state("strConnect") = PageClient.ConnectionString
        page = New WebApplication1.ShowReports()
        ' Page keeps its application state in the private _application field. Setting it makes the
        ' page read strConnect from this state.
        GetType(System.Web.UI.Page).GetField("_application", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(page, state)
    End Sub

    Private Shared Function Column(ByVal report As DataSet, ByVal name As String) As List(Of String)
        Dim values As New List(Of String)
        For Each row As DataRow In report.Tables(0).Rows
            values.Add(CStr(row(name)))
        Next
        Return values
    End Function

    <Fact>
    Public Sub SalesReportValuesEachOrderLineAtTheVideoPrice()
        Dim report As DataSet = page.GetSalesReport()
        ' The filter takes the report's first line for the recent order.
        Dim line As DataRow = report.Tables(0).Select("OrderID = '" & rows.RecentOrder & "'")(0)
        Assert.Equal(rows.RecentMovie, line("MovID"))
        ' 3 copies at 4.50 give 13.50.
        Assert.Equal(13.5D, CDec(line("OrderValue")))
    End Sub

    <Fact>
    Public Sub MoviesInDemandHoldOnlyMoviesOrderedInTheLastSevenDays()
        Dim movies As List(Of String) = Column(page.GetMoviesInDemand(), "Movie ID")
        Assert.Contains(rows.RecentMovie, movies)
        ' Ordered 1 day ago is inside the last seven days. Ordered only 30 days ago is not.
        Assert.DoesNotContain(rows.OldMovie, movies)
    End Sub

    <Fact>
    Public Sub FrequentCustomersHaveMoreThanFiveOrders()
        Dim customers As List(Of String) = Column(page.GetCustomerDetails(), "Customer ID")
        Assert.Contains(rows.SixOrders, customers)
        ' Six orders is more than five, but five is not.
        Assert.DoesNotContain(rows.FiveOrders, customers)
    End Sub
End Class
