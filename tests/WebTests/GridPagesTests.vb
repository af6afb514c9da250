''' <summary>
''' The staff grids clicked through over HTTP as a person does: those of producers, customers,
''' movies and videos from page to page to a new row, edit it, cancel, edit it again, change one
''' cell, update, and delete the row; and the reports of ShowReports.
''' </summary>
Public Class GridPagesTests
    Private ReadOnly client As New PageClient()

    ''' <summary>The grid row that shows the key, or the whole page when the key is Nothing.</summary>
    Private Function Row(ByVal key As String) As String
        If key Is Nothing Then Return client.Html
        Return System.Text.RegularExpressions.Regex.Match(client.Html, "<tr>((?!</tr>).)*?<td>" & key & "</td>.*?</tr>", System.Text.RegularExpressions.RegexOptions.Singleline).Value
    End Function

    ''' <summary>The postback target of the link with the text in the row that shows the key.</summary>
    Private Function Target(ByVal key As String, ByVal text As String) As String
        Dim name As String = System.Text.RegularExpressions.Regex.Match(Row(key), "__doPostBack\(&#39;([^&]*)&#39;,&#39;&#39;\)"">" & text & "</a>").Groups(1).Value
        Assert.NotEqual("", name)
        Return name
    End Function

    Private Sub Click(ByVal key As String, ByVal text As String)
        client.Post("__EVENTTARGET", Target(key, text))
    End Sub

    Private Sub ListPageEditCancelUpdateDelete(ByVal page As String, ByVal table As String, ByVal key As String, ByVal insert As String, ByVal column As String, ByVal cell As Integer, ByVal value As String)
        ' Four rows, more than the grid's page of three; the row clicked is the last one.
        Dim id As String = Nothing
        For i As Integer = 1 To 4
            id = AddPagesTests.NextId(key.Substring(0, 1), key, table)
            PageClient.Scalar(insert, id)
        Next
        client.Get(page)
        Dim pages As Integer = 1
        While Not client.Html.Contains("<td>" & id & "</td>")
            Click(Nothing, "&gt;")
            pages += 1
        End While
        Assert.True(pages > 1)

        Click(id, "Edit")
        Assert.Contains("type=""text""", Row(id))
        Click(id, "Cancel")
        Assert.DoesNotContain("type=""text""", client.Html)

        Click(id, "Edit")
        Dim fields As New List(Of String) From {"__EVENTTARGET", Target(id, "Update")}
        Dim boxes As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches(Row(id), "<input type=""text"" value=""([^""]*)"" name=""([^""]*)""")
        For i As Integer = 0 To boxes.Count - 1
            fields.Add(boxes(i).Groups(2).Value)
            fields.Add(If(i = cell - 3, value, System.Web.HttpUtility.HtmlDecode(boxes(i).Groups(1).Value)))
        Next
        client.Post(fields.ToArray())
        Assert.DoesNotContain("type=""text""", client.Html)
        Assert.Equal(value, PageClient.Scalar("select " & column & " from " & table & " where " & key & " = @p0", id))

        Click(id, "Delete")
        Assert.DoesNotContain("<td>" & id & "</td>", client.Html)
        Assert.Equal(0, CInt(PageClient.Scalar("select count(*) from " & table & " where " & key & " = @p0", id)))
    End Sub

    <Fact>
    Public Sub Producer1ListsPagesEditsUpdatesAndDeletesProducers()
        ListPageEditCancelUpdateDelete("Producer1.aspx", "Producer", "ProdID", "insert into Producer values (@p0, 'Grid Producer')", "Name", 3, "Renamed Producer")
    End Sub

    <Fact>
    Public Sub CustomerListsPagesEditsUpdatesAndDeletesCustomers()
        ListPageEditCancelUpdateDelete("Customer.aspx", "Customer", "CustID", "insert into Customer values (@p0, 'Grid', 'Gail', '1 Road', 'Town', 'State', '12345', '5550100', 'g@example.com', '1980-01-02', '4111', '2030-01-31')", "City", 6, "Newtown")
        ' An emptied date of birth is saved as unknown.
        ListPageEditCancelUpdateDelete("Customer.aspx", "Customer", "CustID", "insert into Customer values (@p0, 'Grid', 'Gail', '1 Road', 'Town', 'State', '12345', '5550100', 'g@example.com', '1980-01-02', '4111', '2030-01-31')", "IsNull(DOB, '')", 11, "")
    End Sub

    <Fact>
    Public Sub MoviesListsPagesEditsUpdatesAndDeletesMovies()
        ListPageEditCancelUpdateDelete("Movies.aspx", "Movie", "MovID", "insert into Movie values (@p0, 'Grid Movie', 'D0001', 'P0001', 90, 'x', 'Drama', 2020)", "MovTitle", 3, "Renamed Movie")
        ' An emptied duration is saved as unknown.
        ListPageEditCancelUpdateDelete("Movies.aspx", "Movie", "MovID", "insert into Movie values (@p0, 'Grid Movie', 'D0001', 'P0001', 90, 'x', 'Drama', 2020)", "IsNull(Duration, '')", 6, "")
    End Sub

    <Fact>
    Public Sub VideoListsPagesEditsUpdatesAndDeletesVideos()
        ListPageEditCancelUpdateDelete("Video.aspx", "Video", "VideoID", "insert into Video values (@p0, 'M0001', 'DVD', 1.50)", "Format", 4, "VHS")
    End Sub

    ''' <summary>How many cells of the grid hold an id with the prefix, such as O0001.</summary>
    Private Function Ids(ByVal prefix As String) As Integer
        Return System.Text.RegularExpressions.Regex.Matches(client.Html, "<td>" & prefix & "\d+</td>").Count
    End Function

    <Fact>
    Public Sub ShowReportsButtonsFillTheGridWithTheirReports()
        client.Get("ShowReports.aspx")
        client.Post("CmdSalesReport", "Sales Report")
        Assert.True(Ids("O") > 0)
        Assert.Contains("<td>Movie Title</td>", client.Post("CmdMoviesInDemand", "Movies in Demand"))
        Assert.True(Ids("M") > 0)
        Assert.Contains("<td>Customer ID</td>", client.Post("CmdFrequentCustDetails", "Frequent Customers"))
        Assert.True(Ids("C") > 0)
    End Sub

    <Fact>
    Public Sub ShowReportsPagesAReportAndAButtonThenShowsItsOwnFirstPage()
        Dim order As String = AddPagesTests.NextId("O", "OrderID", "Orders")
        PageClient.Scalar("insert into Orders values (@p0, GetDate(), 'C9999', 6, 27.48)", order)
        For Each video As String In New String() {"V0001", "V0002", "V0003", "V0004", "V0005", "V0006"}
            PageClient.Scalar("insert into OrderDetail values (@p0, @p1, 1)", order, video)
        Next
        client.Get("ShowReports.aspx")
        client.Post("CmdSalesReport", "Sales Report")
        Click(Nothing, "&gt;")
        Assert.True(Ids("O") > 0)
        client.Post("CmdFrequentCustDetails", "Frequent Customers")
        Assert.True(Ids("C") > 0)
    End Sub
End Class
