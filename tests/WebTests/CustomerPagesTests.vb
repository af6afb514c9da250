''' <summary>
''' The customer pages (Registration, Login, Search with its cart, MyAccount) used over HTTP as a
''' customer does.
''' </summary>
Public Class CustomerPagesTests
    Private Shared Function Label(ByVal html As String, ByVal id As String) As String
        ' Unlike the label helper for the staff pages, this one lets other attributes follow the
        ' id. A missing span reads as "".
        Return System.Text.RegularExpressions.Regex.Match(html, "<span id=""" & id & """[^>]*>([^<]*)</span>").Groups(1).Value
    End Function

    ''' <summary>Posts back a click on the grid link with this text in the row whose cells then match.</summary>
    Private Shared Function Click(ByVal client As PageClient, ByVal link As String, ByVal cells As String, ByVal ParamArray fields() As String) As String
        ' This finds the first link with this text whose row, later on the same line, matches the
        ' cells pattern. An empty pattern takes the first such link. The control name sits between
        ' the HTML-encoded apostrophes that the page renders inside __doPostBack.
        Dim target As String = System.Text.RegularExpressions.Regex.Match(client.Html, "__doPostBack\(&#39;([^&]*)&#39;,&#39;&#39;\)"">" & link & "</a>[^\n]*?" & cells).Groups(1).Value
        ' A grid command posts back through __EVENTTARGET with an empty argument, not through a
        ' button name. Any extra fields, such as a text box, go with it.
        Return client.Post(fields.Concat({"__EVENTTARGET", target, "__EVENTARGUMENT", ""}).ToArray())
    End Function

    Private Shared Function Register(ByVal dob As String, Optional ByVal client As PageClient = Nothing) As String
        ' Without a client, a new session opens Registration. With one, the post goes back on
        ' whatever page that client holds, so one page can register twice.
        If client Is Nothing Then
            client = New PageClient()
            client.Get("Registration.aspx")
        End If
        Return client.Post("txtFname", "Ann", "txtLName", "Lee", "txtAdd", "1 Main St", "txtCity", "Troy", "txtState", "NY", "txtZip", "12180", "txtPhone", "5185550000", "txtEMail", "ann@example.com", "txtDOB", dob, "txtCCNo", "4000000000000002", "txtExpDate", "2030-12-31", "CmdCustDetails", "Register")
    End Function

    <Fact>
    Public Sub RegistrationAddsTheNextCustomerWithWhatWasEntered()
        ' This uses the same numbering as the pages, with the +1 done in SQL. It is read before
        ' registering.
        Dim id As String = "C" & CInt(PageClient.Scalar("Select IsNull(Max(convert(int,substring(CustID,2,4))),0)+1 from Customer")).ToString("0000")
        Assert.Equal("Customer Created Successfully. Customer Id is " & id, Label(Register("1985-02-03"), "lblError"))
        Assert.Equal("Lee", PageClient.Scalar("select LastName from Customer where CustID = @p0 and FirstName = 'Ann'", id))
        ' #2/3/1985# is 3 February 1985 (month/day), the date posted as "1985-02-03".
        Assert.Equal(#2/3/1985#, PageClient.Scalar("select DOB from Customer where CustID = @p0", id))
    End Sub

    <Fact>
    Public Sub RegistrationWithABadDateShowsTheErrorAndAddsNothing()
        ' A customer registered just before, on the same page, leaves no stale success text.
        Dim client As New PageClient()
        client.Get("Registration.aspx")
        ' This first registration succeeds and leaves its success text on the page. The error
        ' check below must therefore see it replaced.
        Register("1985-02-03", client)
        ' Counting after the first registration measures only the bad one.
        Dim count As Integer = CInt(PageClient.Scalar("select count(*) from Customer"))
        ' "31/31/1985" is no date in either day/month order.
        Assert.Equal("The customer could not be created. Check the details entered.", Label(Register("31/31/1985", client), "lblError"))
        Assert.Equal(count, CInt(PageClient.Scalar("select count(*) from Customer")))
    End Sub

    <Fact>
    Public Sub CustomersRegisteringAtOnceEachGetTheirOwnId()
        Dim clients As PageClient() = Enumerable.Range(0, 8).Select(Function(i) New PageClient()).ToArray()
        For Each client As PageClient In clients
            client.Get("Registration.aspx")
        Next
        ' Up to eight registrations post at once. Each one returns its own success label.
        Dim labels As String() = clients.AsParallel().WithDegreeOfParallelism(8).Select(Function(c) Label(Register("1985-02-03", c), "lblError")).ToArray()
        Assert.All(labels, Sub(text) Assert.StartsWith("Customer Created Successfully", text))
        ' Each message ends with the new id, so eight distinct labels mean eight distinct ids.
        Assert.Equal(8, labels.Distinct().Count())
    End Sub

    <Fact>
    Public Sub LoginAcceptsAKnownCustomerIdOnly()
        Dim client As New PageClient()
        client.Get("Login.aspx")
        ' C0000 is never given by the Max+1 numbering, whose least value is 1.
        Assert.Equal("This Customer Id Does not Exist", Label(client.Post("txtCustID", "C0000", "btnLogin", "Login"), "lblError"))
        ' The failed login leaves this session without a card number on Search.
        Assert.Equal("", Label(client.Get("Search.aspx"), "lblCCNo"))
        client.Get("Login.aspx")
        ' The page the login returns shows the card number stored for C0002.
        Assert.Equal(PageClient.Scalar("select CreditCardNum from Customer where CustID = 'C0002'"), Label(client.Post("txtCustID", "C0002", "btnLogin", "Login"), "lblCCNo"))
    End Sub

    <Fact>
    Public Sub ShowAllListsTheMoviesAndAddingWithoutLoginShowsTheMessage()
        Dim client As New PageClient()
        client.Get("Search.aspx")
        ' The grid shows at most ten rows a page, hence Math.Min with the joined row count.
        Dim rows As Integer = CInt(PageClient.Scalar("select count(*) from ActorMovie inner join Video on ActorMovie.MovID = Video.MovID"))
        Assert.Equal(Math.Min(rows, 10), System.Text.RegularExpressions.Regex.Matches(client.Post("CmdShowAllRecords", "Show All"), ">Add to Cart<").Count)
        ' An empty cells pattern clicks the first Add to Cart link.
        Assert.StartsWith("You Need to Login", Label(Click(client, "Add to Cart", ""), "LblSelectMovies"))
    End Sub

    <Theory>
    <InlineData("Actor", "Morrow", "M0002", "M0004")>
    <InlineData("Director", "Lang", "M0002", "M0001")>
    <InlineData("Producer", "Northlight", "M0003", "M0001")>
    <InlineData("Movie", "Glass", "M0004", "M0003")>
    Public Sub SearchListsOnlyWhatMatches(ByVal kind As String, ByVal text As String, ByVal found As String, ByVal other As String)
        Dim client As New PageClient()
        client.Get("Search.aspx")
        Dim html As String = client.Post("lstSearch", kind, "txtSearch", text, "CmdSearch", "Search")
        ' The <td> delimiters stop an id matching inside a longer cell.
        Assert.Contains("<td>" & found & "</td>", html)
        Assert.DoesNotContain("<td>" & other & "</td>", html)
    End Sub

    <Fact>
    Public Sub LoggedInCustomerFillsTheCartAndPlacesTheOrder()
        Dim client As New PageClient()
        client.Get("Login.aspx")
        ' The cart belongs to this cookie session, so every step below uses the same client.
        client.Post("txtCustID", "C0003", "btnLogin", "Login")
        client.Post("lstSearch", "Movie", "txtSearch", "Harbor", "CmdSearch", "Search")
        ' After the DVD copy of M0001 is added, the first cart row for M0001 gives its video id
        ' from the third cell.
        Dim video As String = System.Text.RegularExpressions.Regex.Match(Click(client, "Add to Cart", "<td>M0001</td><td>[^<]*</td><td>DVD</td>"), "<td>M0001</td><td>[^<]*</td><td>(V\d+)</td>").Groups(1).Value
        ' The same movie on VHS is a cart line of its own, and is deleted alone.
        Click(client, "Add to Cart", "<td>M0001</td><td>[^<]*</td><td>VHS</td>")
        ' Deleting the line whose video is V0002 must leave the DVD line, so both copies were
        ' separate lines.
        Assert.Contains("<td>" & video & "</td>", Click(client, "Delete", "<td>M0001</td><td>[^<]*</td><td>V0002</td>"))
        Assert.DoesNotContain("<td>V0002</td>", client.Html)
        client.Post("lstSearch", "Movie", "txtSearch", "Night", "CmdSearch", "Search")
        ' M0003 is added and then deleted, and no line with its video must remain.
        Assert.Matches("<td>M0003</td><td>[^<]*</td><td>V\d", Click(client, "Add to Cart", "<td>M0003</td>"))
        Assert.DoesNotMatch("<td>M0003</td><td>[^<]*</td><td>V\d", Click(client, "Delete", "<td>M0003</td>"))
        ' Edit puts a text box in the M0001 line.
        Click(client, "Edit", "<td>M0001</td>")
        ' The quantity box's posted name is the first input name on the page that starts with
        ' DataGrid3.
        Dim box As String = System.Text.RegularExpressions.Regex.Match(client.Html, "name=""(DataGrid3[^""]*)""").Groups(1).Value
        For Each quantity As String In New String() {"0", "abc"}
            ' Both "0" and "abc" get the same message, and the quantity is not changed.
            Assert.Equal("Quantity should be a positive Numeric value", Label(Click(client, "Update", "", box, quantity), "Label2"))
        Next
        ' The .* has no Singleline, so the 3 must be on the same line as the video cell.
        Assert.Matches("<td>" & video & "</td>.*<td>3</td>", Click(client, "Update", "", box, "3"))
        ' A visitor in another session, not logged in, has a cart of their own, and it is empty.
        Dim visitor As New PageClient()
        visitor.Get("Search.aspx")
        Assert.Equal("Select some Videos before placing an Order", Label(visitor.Post("CmdPlaceOrder", "Place Order"), "Label2"))
        ' The order id is predicted before the order is placed.
        Dim order As String = "O" & CInt(PageClient.Scalar("Select IsNull(Max(convert(int,substring(OrderID,2,4))),0)+1 from Orders")).ToString("0000")
        client.Post("CmdPlaceOrder", "Place Order")
        Assert.Equal("C0003", PageClient.Scalar("select CustID from Orders where OrderID = @p0 and TotalQtyOrdered = 3", order))
        ' OrderValue must equal three times that video's price. A price of 2.00, for example,
        ' gives 6.00.
        Assert.Equal(3 * CDec(PageClient.Scalar("select Price from Video where VideoID = @p0", video)), PageClient.Scalar("select OrderValue from Orders where OrderID = @p0", order))
        Assert.Equal(3, CInt(PageClient.Scalar("select Qty from OrderDetail where OrderID = @p0 and VideoID = @p1", order, video)))
    End Sub

    <Fact>
    Public Sub CustomersOrderingAtOnceEachGetTheirOwnOrder()
        Dim count As Integer = CInt(PageClient.Scalar("select count(*) from Orders where CustID = 'C0001'"))
        Dim clients As PageClient() = Enumerable.Range(0, 6).Select(Function(i) New PageClient()).ToArray()
        For Each client As PageClient In clients
            ' Each of the six sessions logs in as the same customer and gets M0001 into its own
            ' cart, one session at a time.
            client.Get("Login.aspx")
            client.Post("txtCustID", "C0001", "btnLogin", "Login")
            client.Post("lstSearch", "Movie", "txtSearch", "Harbor", "CmdSearch", "Search")
            Click(client, "Add to Cart", "<td>M0001</td>")
        Next
        ' Only the place-order posts overlap.
        clients.AsParallel().WithDegreeOfParallelism(6).ForAll(Sub(c) c.Post("CmdPlaceOrder", "Place Order"))
        ' Six new rows show that each overlapping order was stored.
        Assert.Equal(count + 6, CInt(PageClient.Scalar("select count(*) from Orders where CustID = 'C0001'")))
    End Sub

    <Fact>
    Public Sub PlacingAnOrderWithAnEmptyCartShowsTheMessage()
        Dim client As New PageClient()
        client.Get("Search.aspx")
        Assert.Equal("Select some Videos before placing an Order", Label(client.Post("CmdPlaceOrder", "Place Order"), "Label2"))
    End Sub

    <Fact>
    Public Sub MyAccountListsACustomersOrdersAndAnOrdersLines()
        Dim client As New PageClient()
        client.Get("MyAccount.aspx")
        ' On this page the unknown-id message is shown in CustomValidator1.
        Assert.Equal("This Customer Id Does not Exist", Label(client.Post("txtCustID", "C0000", "btnGetData", "Get My Orders"), "CustomValidator1"))
        Dim html As String = client.Post("txtCustID", "C0002", "btnGetData", "Get My Orders")
        ' Each order row has one postback link into dgAccountDetails, so the link count equals
        ' C0002's order count.
        Assert.Equal(CInt(PageClient.Scalar("select count(*) from Orders where CustID = 'C0002'")), System.Text.RegularExpressions.Regex.Matches(html, "__doPostBack\(&#39;dgAccountDetails").Count)
        ' The order id is the link text. txtCustID goes with the click so the grid is filled
        ' again.
        Assert.Contains("<td>V0004</td><td>3</td>", Click(client, "O0008", "", "txtCustID", "C0002"))
    End Sub
End Class
