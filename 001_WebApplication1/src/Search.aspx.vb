Imports System.Web.UI.WebControls

Public Class Search
    Inherits System.Web.UI.Page
    Private Shared ReadOnly NextIdLock As New Object
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Each request starts with a new, empty table. DataGrid1_ItemCommand adds the schema to it
    ''' only when the session has no cart yet. Otherwise it swaps this field for the table already
    ''' in session, so later edits change that same session object.
    ''' </summary>
    Private Cart As New DataTable
    Protected WithEvents LblCCNum As System.Web.UI.WebControls.Label
    Protected WithEvents Image2 As System.Web.UI.WebControls.Image
    Protected WithEvents Image1 As System.Web.UI.WebControls.Image
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents HyperLink3 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink2 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink4 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink1 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' View over the cart that BindGrid shows. Page_Load rebuilds it from the session cart on every
    ''' request, so the edit, cancel and place-order handlers read the current cart without loading
    ''' it themselves.
    ''' </summary>
    Private CartView As DataView = New DataView

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Protected WithEvents txtSearch As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button3 As System.Web.UI.WebControls.Button
    Protected WithEvents CmdShowAllRecords As System.Web.UI.WebControls.Button
    Protected WithEvents CheckBoxList1 As System.Web.UI.WebControls.CheckBoxList
    Protected WithEvents CmdSearch As System.Web.UI.WebControls.Button
    Protected WithEvents lstSearch As System.Web.UI.WebControls.DropDownList
    Protected WithEvents RangeValidator1 As System.Web.UI.WebControls.RangeValidator
    Protected WithEvents DataGrid3 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents LblBrowseBy As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents lblCCNo As System.Web.UI.WebControls.Label
    Protected WithEvents lblValidUpTo As System.Web.UI.WebControls.Label
    Protected WithEvents CmdPlaceOrder As System.Web.UI.WebControls.Button
    Protected WithEvents LblSearchText As System.Web.UI.WebControls.Label
    Protected WithEvents LblMsg As System.Web.UI.WebControls.Label
    Protected WithEvents LblSelectMovies As System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Runs on every request. It is also called directly by Button3_Click and
    ''' CmdShowAllRecords_Click to redo this work after a flag changes. It restores the cart view,
    ''' shows card details only to a logged-in user, and loads the full movie list only when the
    ''' LoadPage flag asks for it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Not Session("ShoppingCart") Is Nothing Then CartView = New DataView(Session("ShoppingCart"))
        ' Any value other than "Yes" counts as logged out, and an unset session entry compares as
        ' an empty string, so it also blanks the card labels.
        If Session("UserLoggedIn") <> "Yes" Then
            lblCCNo.Text = ""
            lblValidUpTo.Text = ""
        Else

            lblCCNo.Text = Session("CCNum")
            lblValidUpTo.Text = Session("ValidUpTo")

        End If

        ' The flag is "Yes" only until LoadGrid succeeds, which sets it back to "No". So the full
        ' list is fetched once per request for it, not on every postback. In this class only
        ' CmdShowAllRecords_Click sets it to "Yes".
        If Session("LoadPage") = "Yes" Then
            LoadGrid()
        End If

    End Sub

    ''' <summary>
    ''' Fetches every movie with no filter and no DISTINCT. It returns one row per actor and video
    ''' pairing, so a movie with 2 actors in 3 formats shows as 6 rows. On failure only a message is
    ''' shown, and LoadPage stays "Yes", so the next load tries again.
    ''' </summary>
    Private Function LoadGrid()
        Dim sqlString As String
        Dim strConnect As Object
        Dim conSearch As SqlClient.SqlConnection
        Dim adaptSearch As SqlClient.SqlDataAdapter
        Dim dsSearch As DataSet
        'Get the Connection String from The Global.asax File
        strConnect = Application("strConnect")
        ' The connection is never opened here, because SqlDataAdapter.Fill opens a closed
        ' connection itself and closes it when done.
        conSearch = New SqlClient.SqlConnection(strConnect)
        dsSearch = New DataSet()

        Try
            sqlString = "SELECT " & _
                             "Movie.MovID as [Movie id], " & _
                             "Movie.MovTitle as [Movie]," & _
                             "Video.Format, " & _
                            "Actor.FirstName +' '+Actor.LastName AS Actor, " & _
                              "Director.FirstName +' '+ Director.LastName AS Director, " & _
                              "Producer.Name AS Producer " & _
                              "FROM Actor INNER JOIN " & _
                               "ActorMovie ON Actor.ActorID = ActorMovie.ActorID INNER JOIN " & _
                               "Movie ON ActorMovie.MovID = Movie.MovID INNER JOIN " & _
                               "Director ON Movie.DirID = Director.DirID INNER JOIN " & _
                               "Producer ON Movie.ProdID = Producer.ProdID INNER JOIN " & _
                               "Video ON Movie.MovID = Video.MovID"
            'Create Command Object
            adaptSearch = New SqlClient.SqlDataAdapter(sqlString, conSearch)
            'Fill Gets the Result Set
            adaptSearch.Fill(dsSearch)
            ' With a DataSet as the source and no DataMember set, the grid binds to the first
            ' table that Fill created.
            DataGrid1.DataSource = dsSearch
            DataGrid1.DataBind()

            Session("LoadPage") = "No"
        Catch err As Exception
            LblSelectMovies.Text = "Errors Occured."
        End Try



    End Function

    ''' <summary>
    ''' Sets the new page and then reruns the show-all path, which fetches the unfiltered list
    ''' again. Paging therefore always moves through the full list, not through the last search
    ''' result.
    ''' </summary>
    Private Sub DataGrid1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        DataGrid1.DataBind()
        CmdShowAllRecords_Click(source, e)
    End Sub

    ''' <summary>
    ''' Filters the same join by the field chosen in lstSearch and keeps only distinct rows. Actor
    ''' and director names are matched on first and last name joined with no space. For example,
    ''' "nSmi" matches John Smith, but "John Smith" does not.
    ''' </summary>
    Private Sub CmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSearch.Click
        Dim sqlString, whereString As String
        Dim strConnect As Object
        Dim conSearch As SqlClient.SqlConnection
        Dim adaptSearch As SqlClient.SqlDataAdapter
        Dim dsSearch As DataSet
        'Get the Connection String from The Global.asax File
        strConnect = Application("strConnect")
        conSearch = New SqlClient.SqlConnection(strConnect)
        dsSearch = New DataSet()
        Dim cmbStr As String
        cmbStr = lstSearch.SelectedItem.Text
        ' If the selected text is none of these four values, whereString stays Nothing and adds
        ' nothing to the query. The search then returns every row, and @Search is simply unused.
        Select Case cmbStr
            Case "Actor"
                whereString = " Where Actor.FirstName+Actor.LastName Like @Search"
            Case "Director"
                whereString = " Where Director.FirstName+Director.LastName Like @Search"
            Case "Producer"
                whereString = " Where Producer.Name Like @Search"
            Case "Movie"
                whereString = " Where Movie.MovTitle Like @Search"
        End Select


        sqlString = "SELECT Distinct Movie.MovID," _
                         & " Movie.MovTitle," _
                         & "Video.Format, " _
                         & "Actor.FirstName +' '+Actor.LastName AS Actor, " _
                         & "Director.FirstName +' '+ Director.LastName AS Director, " _
                         & "Producer.Name AS Producer " _
                         & "FROM Actor INNER JOIN " _
                         & "ActorMovie ON Actor.ActorID = ActorMovie.ActorID INNER JOIN " _
                         & "Movie ON ActorMovie.MovID = Movie.MovID INNER JOIN " _
                         & "Director ON Movie.DirID = Director.DirID INNER JOIN " _
                         & "Producer ON Movie.ProdID = Producer.ProdID INNER JOIN " _
                         & "Video ON Movie.MovID = Video.MovID" _
                         & "" _
                         & whereString
        'Create Command Object
        adaptSearch = New SqlClient.SqlDataAdapter(sqlString, conSearch)
        ' The search text is wrapped in % signs, so "rock" becomes "%rock%" and matches anywhere
        ' in the field. The text goes in as a parameter, not into the SQL string.
        adaptSearch.SelectCommand.Parameters.AddWithValue("@Search", "%" & txtSearch.Text & "%")
        'Fill Gets the Result Set
        adaptSearch.Fill(dsSearch)
        DataGrid1.DataSource = dsSearch
        DataGrid1.DataBind()

    End Sub

    ''' <summary>
    ''' Redoes the page-load work and empties the search box. The movie grid reloads only if
    ''' LoadPage is still "Yes" at that moment.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Page_Load(sender, e)
        txtSearch.Text = ""
    End Sub
    ''' <summary>
    ''' Adds the clicked movie and format to the session cart for logged-in users. DataGrid1 raises
    ''' this event for pager clicks too, so "Page" commands return early in both branches, and a
    ''' logged-out user paging sees no login message.
    ''' </summary>
    Private Sub DataGrid1_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.ItemCommand

        If Session("UserLoggedIn") <> "Yes" Then
            If e.CommandName = "Page" Then
                Exit Sub
            End If
            LblSelectMovies.Text = "You Need to Login before adding an Item to your cart.If you have not Registered, then register yourself to Place and Order"
            Exit Sub
        Else
            If e.CommandName = "Page" Then
                Exit Sub
            End If

        End If
        Dim MovId1, Format1, Movie1, video1 As String
        Dim price1 As Decimal
        ' The cell indexes follow the query's column order shifted by one leading grid column:
        ' cell 1 is the movie id and cell 3 is the format.
        MovId1 = e.Item.Cells(1).Text
        Format1 = e.Item.Cells(3).Text
        Dim strConnect As Object
        strConnect = Application("strConnect")
        Dim sqlString As String
        ' Looks up the exact video for the pair (movie id, format) to get its title, video id and
        ' price. These come from the database, not from the grid text.
        sqlString = "SELECT Movie.MovID, Movie.MovTitle, Video.VideoID,Video.Format, Video.Price FROM Movie INNER JOIN Video ON Movie.MovID = dbo.Video.MovID where Movie.MovId=@MovId and Video.Format=@Format"

        Dim Conn1 As SqlClient.SqlConnection
        Dim Cmd1 As SqlClient.SqlCommand
        Conn1 = New SqlClient.SqlConnection(strConnect)
        Cmd1 = New SqlClient.SqlCommand(sqlString, Conn1)
        Cmd1.Parameters.AddWithValue("@MovId", MovId1)
        Cmd1.Parameters.AddWithValue("@Format", Format1)
        Conn1.Open()
        Dim DRead1 As SqlClient.SqlDataReader
        DRead1 = Cmd1.ExecuteReader()
        ' Only the last row read is kept. With no match, Movie1 and video1 stay Nothing and price1
        ' stays 0 when the row is added below.
        While DRead1.Read
            Movie1 = DRead1.GetString(1)
            video1 = DRead1.GetString(2)
            Format1 = DRead1.GetString(3)
            price1 = DRead1.GetDecimal(4)

        End While
        DRead1.Close()
        Conn1.Close()
        'add the item to the cart
        If (Session("ShoppingCart") Is Nothing) Then
            Cart.Columns.Add(New DataColumn("MovId", GetType(String)))
            Cart.Columns.Add(New DataColumn("Movie", GetType(String)))
            Cart.Columns.Add(New DataColumn("VideoId", GetType(String)))
            Cart.Columns.Add(New DataColumn("Format", GetType(String)))
            Cart.Columns.Add(New DataColumn("Price", GetType(String)))
            Cart.Columns.Add(New DataColumn("Quantity", GetType(String)))
            Session("ShoppingCart") = Cart
        Else
            Cart = Session("ShoppingCart")
        End If

        Dim NewRow As DataRow = Cart.NewRow
        NewRow(0) = MovId1
        NewRow(1) = Movie1
        NewRow(2) = video1
        NewRow(3) = Format1
        NewRow(4) = price1
        ' Each add starts at quantity 1 in a new row. Adding the same video twice gives two rows,
        ' not quantity 2.
        NewRow(5) = 1
        Cart.Rows.Add(NewRow)
        CartView = New DataView(Cart)
        CartView.Sort = "MovId"
        Session("ShoppingCart") = Cart

        Cart = Session("ShoppingCart")
        CartView = New DataView(Cart)
        BindGrid()
    End Sub

    ''' <summary>
    ''' Binds the cart grid to whatever CartView holds at that moment, so callers must have pointed
    ''' CartView at the current cart first.
    ''' </summary>
    Sub BindGrid()
        DataGrid3.DataSource = CartView
        DataGrid3.DataBind()

    End Sub

    ''' <summary>
    ''' Leaves edit mode without saving and hides any quantity error message.
    ''' </summary>
    Private Sub DataGrid3_CancelCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid3.CancelCommand
        Label2.Text = ""
        Label2.Visible = False
        DataGrid3.EditItemIndex = -1
        BindGrid()
    End Sub

    ''' <summary>
    ''' Puts the clicked row into edit mode, which makes the DataGrid render its editable cells,
    ''' such as the quantity text box read in UpdateCommand.
    ''' </summary>
    Private Sub DataGrid3_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid3.EditCommand
        DataGrid3.EditItemIndex = e.Item.ItemIndex
        BindGrid()

    End Sub

    ''' <summary>
    ''' Replaces the edited cart row with a copy that has the new quantity. The updated item
    ''' therefore moves to the end of the table. The cell indexes are DataGrid3's own: cell 2 is the
    ''' movie id, cell 4 the video id, and cell 7 holds the quantity editor.
    ''' </summary>
    Private Sub DataGrid3_UpdateCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid3.UpdateCommand
        'update the quantity
        Dim MovId, Movie, Format, VideoId, Quantity, Price As String
        Dim NewRow As DataRow
        'Get the Media information from the table cell

        MovId = e.Item.Cells(2).Text

        Dim txtbox As TextBox = e.Item.Cells(7).Controls(0)
        Quantity = txtbox.Text
        ' Both branches reject the quantity with the same message. "abc" fails IsNumeric, while
        ' "0" and "-2" fail the positive check. "2.5" passes, because CDbl accepts fractions.
        If IsNumeric(txtbox.Text) = False Then
            'Show error message
            Label2.Visible = True
            Label2.Text = "Quantity should be a positive Numeric value"
            Exit Sub
        ElseIf CDbl(Quantity) <= 0 Then
            'Show error message
            Label2.Visible = True
            Label2.Text = "Quantity should be a positive Numeric value"
            Exit Sub
        End If
        Label2.Visible = False
        Dim DelMedia As String

        DelMedia = (e.Item.Cells(4).Text)

        Cart = Session("ShoppingCart")
        CartView = New DataView(Cart)
        ' Selects cart rows by video id. The value is put inside quotes in the filter text, and
        ' only the first match is replaced.
        CartView.RowFilter = "VideoId='" & DelMedia & "'"
        If CartView.Count > 0 Then
            'Take the item information from the cart kept on the server
            Movie = CStr(CartView(0)("Movie"))
            VideoId = CStr(CartView(0)("VideoId"))
            Format = CStr(CartView(0)("Format"))
            Price = CStr(CartView(0)("Price"))
            ' Deleting through the filtered view removes the row from Cart itself, and Cart is the
            ' table held in session.
            CartView.Delete(0)
        Else
            ' If the video is no longer in the cart, the handler just leaves edit mode and redraws
            ' without changing anything.
            CartView.RowFilter = ""
            DataGrid3.EditItemIndex = -1
            BindGrid()
            Exit Sub
        End If
        CartView.RowFilter = ""
        'end of code to delete the item selected

        NewRow = Cart.NewRow()
        'Add the new item information and return
        NewRow("MovId") = MovId
        NewRow("Movie") = Movie
        NewRow("VideoId") = VideoId
        NewRow("Format") = Format
        NewRow("Price") = Price
        NewRow("Quantity") = Quantity
        Cart.Rows.Add(NewRow)
        DataGrid3.EditItemIndex = -1
        BindGrid()
    End Sub

    ''' <summary>
    ''' Removes one cart row that has the clicked video id. If no row matches, nothing changes, and
    ''' the grid is redrawn either way.
    ''' </summary>
    Private Sub DataGrid3_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid3.DeleteCommand
        'Delete the selected item from the shopping cart

        Dim DelMedia As String
        DelMedia = (e.Item.Cells(4).Text)

        Cart = Session("ShoppingCart")
        CartView = New DataView(Cart)
        CartView.RowFilter = "VideoId='" & DelMedia & "'"
        If CartView.Count > 0 Then
            CartView.Delete(0)
        End If
        CartView.RowFilter = ""
        'end of code to delete the item selected
        BindGrid()

    End Sub

    ''' <summary>
    ''' Turns the cart into one Orders row plus one OrderDetail row per cart row. It first adds up
    ''' the totals, then creates a new order id and inserts the header while holding the lock, and
    ''' then inserts the details.
    ''' </summary>
    Private Sub CmdPlaceOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPlaceOrder.Click
        'insert the new order information in the DB

        Dim j As Integer
        ' CartView was rebuilt from the session cart in Page_Load, so this is the cart's row
        ' count. An empty or missing cart stops here with a message.
        Dim Count1 As Integer = CartView.Count()
        Dim NoItems As Integer
        Dim sqlString As String

        Dim recInsert As SqlClient.SqlCommand

        'check if at least 1 item is selected
        If Count1 = 0 Then
            'Show error Message
            Label2.Visible = True
            Label2.Text = "Select some Videos before placing an Order"


            Exit Sub
        Else
            Label2.Visible = False
            Dim strConnect As Object
            Dim TotalPrice As Decimal = 0
            NoItems = 0
            Dim OrderId As String
            Dim OrderNumber As String
            Dim VideoId, strSQL, CustomerId, Quantity As String

            Dim Price1 As Decimal, Quantity1 As Integer


            ' The string price and quantity are converted to numbers. For example, a cart of
            ' ("3.50", "2") and ("4", "1") gives NoItems 3 and TotalPrice 11.00.
            For j = 0 To Count1 - 1
                Price1 = (CartView.Table.Rows(j).Item(4))
                Quantity1 = (CartView.Table.Rows(j).Item(5))
                NoItems = NoItems + CartView.Table.Rows(j).Item(5)
                TotalPrice = TotalPrice + (Quantity1 * Price1)
            Next

            strConnect = Application("strConnect")


            'get the next OrderID
            Dim con As SqlClient.SqlConnection
            Dim Cmd As SqlClient.SqlCommand
            ' Reads the four characters after the first letter of each OrderID as a number and
            ' adds 1 to the highest. If the largest is "O0041", this gives 42. An empty Orders
            ' table gives 1.
            sqlString = "Select IsNull(Max(convert(int,substring(OrderID,2,4))),0)+1 as orderId from Orders"
            con = New SqlClient.SqlConnection(strConnect)
            Cmd = New SqlClient.SqlCommand(sqlString, con)
            ' One request at a time reads the highest number and inserts the next one, so requests at
            ' the same moment get different IDs.
            SyncLock NextIdLock
                con.Open()
                Dim DR As SqlClient.SqlDataReader
                DR = Cmd.ExecuteReader()
                While DR.Read
                    OrderId = (DR.GetInt32(0))
                End While
                DR.Close()
                con.Close()
                'check the number of characters in the order number, then pad with zeros accordingly
                OrderNumber = OrderId
                OrderId = "O"
                If OrderNumber.Length = 1 Then
                    OrderId = OrderId & "000"
                ElseIf OrderNumber.Length = 2 Then
                    OrderId = OrderId & "00"
                ElseIf OrderNumber.Length = 3 Then
                    OrderId = OrderId & "0"
                End If
                OrderId = OrderId & OrderNumber

                'create the order
                '1-Insert the record in Orders table

                CustomerId = Session("CustId")

                con.Open()
                strSQL = "Insert Into Orders Values(@OrderId,@OrderDate,@CustId,@NoItems,@TotalPrice)"

                recInsert = New SqlClient.SqlCommand(strSQL, con)
                recInsert.Parameters.AddWithValue("@OrderId", OrderId)
                ' The order date is sent as text built from the server's current local time.
                recInsert.Parameters.AddWithValue("@OrderDate", CStr(Now))
                recInsert.Parameters.AddWithValue("@CustId", If(CustomerId, ""))
                recInsert.Parameters.AddWithValue("@NoItems", NoItems)
                recInsert.Parameters.AddWithValue("@TotalPrice", TotalPrice)
                ' The insert happens inside the lock, so the next request's MAX query already sees
                ' this order and picks the next number.
                recInsert.ExecuteNonQuery()
            End SyncLock
            recInsert = Nothing
            con.Close()

            'to insert item information in orderdetail table
            con.Open()
            Dim b As Integer = 0
            For b = 0 To Count1 - 1
                VideoId = CartView.Table.Rows(b).Item(2)
                Quantity = CartView.Table.Rows(b).Item(5)
                strSQL = "Insert Into OrderDetail(OrderId,VideoId,Qty) Values(@OrderId,@VideoId,@Qty)"
                recInsert = New SqlClient.SqlCommand(strSQL, con)
                recInsert.Parameters.AddWithValue("@OrderId", OrderId)
                recInsert.Parameters.AddWithValue("@VideoId", VideoId)
                recInsert.Parameters.AddWithValue("@Qty", Quantity)
                recInsert.ExecuteNonQuery()
                recInsert = Nothing
            Next
            con.Close()
        End If

    End Sub

    ''' <summary>
    ''' Marks the user as logged out when this link is data-bound, not when it is clicked.
    ''' </summary>
    Private Sub HyperLink4_DataBinding(ByVal sender As Object, ByVal e As System.EventArgs) Handles HyperLink4.DataBinding
        Session("UserLoggedIn") = "No"

    End Sub

    ''' <summary>
    ''' Sets the flag so that the Page_Load call reruns LoadGrid for the full list. It then clears
    ''' the search box.
    ''' </summary>
    Private Sub CmdShowAllRecords_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdShowAllRecords.Click
        Session("LoadPage") = "Yes"
        Page_Load(sender, e)
        txtSearch.Text = ""
    End Sub
End Class
