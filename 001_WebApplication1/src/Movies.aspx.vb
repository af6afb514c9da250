Option Explicit On
Option Strict On

Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Data.SqlClient


''' <summary>
''' Lists the rows of the Movie table in a paged DataGrid and lets the user edit or delete them in
''' place. Page_Init builds the data adapter, its four SQL commands and the typed dataset; Page_Load
''' then fills the dataset on every request. Each grid command finds its row by the grid's data key,
''' changes the row in the dataset, calls the adapter's Update to send the matching SQL, and
''' rebinds. Which row is in edit mode and which page is shown are kept only in the grid's
''' EditItemIndex and CurrentPageIndex across postbacks.
''' </summary>
Public Class Movies
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' The adapter does not use this value. Its commands run on SqlConnection1, whose string is
    ''' read from application state under the same key.
    ''' </summary>
    Dim strConnectionString As String = System.Configuration.ConfigurationManager.AppSettings("strConnect")
        Dim sqlString As String

        ''' <summary>
        ''' Field initializers run in declaration order, so strConnectionString is already set here.
        ''' Moving this line above it would build the connection with Nothing.
        ''' </summary>
        Dim MyConnection As New SqlConnection(strConnectionString)

#Region " Web Form Designer Generated Code "

        'This call is required by the Web Form Designer.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.SqlDataAdapter1 = New System.Data.SqlClient.SqlDataAdapter
            Me.SqlDeleteCommand1 = New System.Data.SqlClient.SqlCommand
            Me.SqlConnection1 = New System.Data.SqlClient.SqlConnection
            Me.SqlInsertCommand1 = New System.Data.SqlClient.SqlCommand
            Me.SqlSelectCommand1 = New System.Data.SqlClient.SqlCommand
            Me.SqlUpdateCommand1 = New System.Data.SqlClient.SqlCommand
            Me.DsMovies1 = New WebApplication1.dsMovies
            CType(Me.DsMovies1, System.ComponentModel.ISupportInitialize).BeginInit()
            '
            'SqlDataAdapter1
            '
            Me.SqlDataAdapter1.DeleteCommand = Me.SqlDeleteCommand1
            Me.SqlDataAdapter1.InsertCommand = Me.SqlInsertCommand1
            Me.SqlDataAdapter1.SelectCommand = Me.SqlSelectCommand1
            Me.SqlDataAdapter1.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Movie", New System.Data.Common.DataColumnMapping() {New System.Data.Common.DataColumnMapping("MovID", "MovID"), New System.Data.Common.DataColumnMapping("MovTitle", "MovTitle"), New System.Data.Common.DataColumnMapping("DirID", "DirID"), New System.Data.Common.DataColumnMapping("ProdID", "ProdID"), New System.Data.Common.DataColumnMapping("Duration", "Duration"), New System.Data.Common.DataColumnMapping("Description", "Description"), New System.Data.Common.DataColumnMapping("Category", "Category"), New System.Data.Common.DataColumnMapping("ReleaseYear", "ReleaseYear")})})
            Me.SqlDataAdapter1.UpdateCommand = Me.SqlUpdateCommand1
            '
            'SqlDeleteCommand1
            '
            Me.SqlDeleteCommand1.CommandText = "DELETE FROM Movie WHERE (MovID = @Original_MovID) AND (Category = @Original_Categ" & _
            "ory OR @Original_Category IS NULL AND Category IS NULL) AND (Description = @Orig" & _
            "inal_Description OR @Original_Description IS NULL AND Description IS NULL) AND (" & _
            "DirID = @Original_DirID OR @Original_DirID IS NULL AND DirID IS NULL) AND (Durati" & _
            "on = @Original_Duration OR @Original_Duration IS NULL AND Duration IS NULL) AND (" & _
            "MovTitle = @Original_MovTitle) AND (ProdID = @Original_ProdID OR @Original_ProdI" & _
            "D IS NULL AND ProdID IS NULL) AND (ReleaseYear = @Original_ReleaseYear OR @Origin" & _
            "al_ReleaseYear IS NULL AND ReleaseYear IS NULL)"
            Me.SqlDeleteCommand1.Connection = Me.SqlConnection1
            Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_MovID", System.Data.SqlDbType.VarChar, 5, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "MovID", System.Data.DataRowVersion.Original, Nothing))
            Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Category", System.Data.SqlDbType.VarChar, 20, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Category", System.Data.DataRowVersion.Original, Nothing))
            Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Description", System.Data.SqlDbType.VarChar, 255, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Description", System.Data.DataRowVersion.Original, Nothing))
            Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DirID", System.Data.SqlDbType.VarChar, 5, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DirID", System.Data.DataRowVersion.Original, Nothing))
            Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Duration", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Duration", System.Data.DataRowVersion.Original, Nothing))
            Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_MovTitle", System.Data.SqlDbType.VarChar, 40, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "MovTitle", System.Data.DataRowVersion.Original, Nothing))
            Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_ProdID", System.Data.SqlDbType.VarChar, 5, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "ProdID", System.Data.DataRowVersion.Original, Nothing))
            Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_ReleaseYear", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "ReleaseYear", System.Data.DataRowVersion.Original, Nothing))
            '
            'SqlConnection1
            '
            Me.SqlConnection1.ConnectionString = CStr(Application("strConnect"))
            '
            'SqlInsertCommand1
            '
            Me.SqlInsertCommand1.CommandText = "INSERT INTO Movie(MovID, MovTitle, DirID, ProdID, Duration, Description, Category" & _
            ", ReleaseYear) VALUES (@MovID, @MovTitle, @DirID, @ProdID, @Duration, @Descripti" & _
            "on, @Category, @ReleaseYear); SELECT MovID, MovTitle, DirID, ProdID, Duration, D" & _
            "escription, Category, ReleaseYear FROM Movie WHERE (MovID = @MovID)"
            Me.SqlInsertCommand1.Connection = Me.SqlConnection1
            Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@MovID", System.Data.SqlDbType.VarChar, 5, "MovID"))
            Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@MovTitle", System.Data.SqlDbType.VarChar, 40, "MovTitle"))
            Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DirID", System.Data.SqlDbType.VarChar, 5, "DirID"))
            Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@ProdID", System.Data.SqlDbType.VarChar, 5, "ProdID"))
            Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Duration", System.Data.SqlDbType.Int, 4, "Duration"))
            Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Description", System.Data.SqlDbType.VarChar, 255, "Description"))
            Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Category", System.Data.SqlDbType.VarChar, 20, "Category"))
            Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@ReleaseYear", System.Data.SqlDbType.Int, 4, "ReleaseYear"))
            '
            'SqlSelectCommand1
            '
            Me.SqlSelectCommand1.CommandText = "SELECT MovID, MovTitle, DirID, ProdID, Duration, Description, Category, ReleaseYe" & _
            "ar FROM Movie"
            Me.SqlSelectCommand1.Connection = Me.SqlConnection1
            '
            'SqlUpdateCommand1
            '
            Me.SqlUpdateCommand1.CommandText = "UPDATE Movie SET MovID = @MovID, MovTitle = @MovTitle, DirID = @DirID, ProdID = @" & _
            "ProdID, Duration = @Duration, Description = @Description, Category = @Category, " & _
            "ReleaseYear = @ReleaseYear WHERE (MovID = @Original_MovID) AND (Category = @Orig" & _
            "inal_Category OR @Original_Category IS NULL AND Category IS NULL) AND (Descripti" & _
            "on = @Original_Description OR @Original_Description IS NULL AND Description IS NU" & _
            "LL) AND (DirID = @Original_DirID OR @Original_DirID IS NULL AND DirID IS NULL) AN" & _
            "D (Duration = @Original_Duration OR @Original_Duration IS NULL AND Duration IS N" & _
            "ULL) AND (MovTitle = @Original_MovTitle) AND (ProdID = @Original_ProdID OR @Origi" & _
            "nal_ProdID IS NULL AND ProdID IS NULL) AND (ReleaseYear = @Original_ReleaseYear O" & _
            "R @Original_ReleaseYear IS NULL AND ReleaseYear IS NULL); SELECT MovID, MovTitle," & _
            " DirID, ProdID, Duration, Description, Category, ReleaseYear FROM Movie WHERE (Mo" & _
            "vID = @MovID)"
            Me.SqlUpdateCommand1.Connection = Me.SqlConnection1
            Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@MovID", System.Data.SqlDbType.VarChar, 5, "MovID"))
            Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@MovTitle", System.Data.SqlDbType.VarChar, 40, "MovTitle"))
            Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DirID", System.Data.SqlDbType.VarChar, 5, "DirID"))
            Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@ProdID", System.Data.SqlDbType.VarChar, 5, "ProdID"))
            Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Duration", System.Data.SqlDbType.Int, 4, "Duration"))
            Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Description", System.Data.SqlDbType.VarChar, 255, "Description"))
            Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Category", System.Data.SqlDbType.VarChar, 20, "Category"))
            Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@ReleaseYear", System.Data.SqlDbType.Int, 4, "ReleaseYear"))
            Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_MovID", System.Data.SqlDbType.VarChar, 5, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "MovID", System.Data.DataRowVersion.Original, Nothing))
            Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Category", System.Data.SqlDbType.VarChar, 20, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Category", System.Data.DataRowVersion.Original, Nothing))
            Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Description", System.Data.SqlDbType.VarChar, 255, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Description", System.Data.DataRowVersion.Original, Nothing))
            Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DirID", System.Data.SqlDbType.VarChar, 5, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DirID", System.Data.DataRowVersion.Original, Nothing))
            Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Duration", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Duration", System.Data.DataRowVersion.Original, Nothing))
            Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_MovTitle", System.Data.SqlDbType.VarChar, 40, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "MovTitle", System.Data.DataRowVersion.Original, Nothing))
            Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_ProdID", System.Data.SqlDbType.VarChar, 5, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "ProdID", System.Data.DataRowVersion.Original, Nothing))
            Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_ReleaseYear", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "ReleaseYear", System.Data.DataRowVersion.Original, Nothing))
            '
            'DsMovies1
            '
            Me.DsMovies1.DataSetName = "dsMovies"
            Me.DsMovies1.Locale = New System.Globalization.CultureInfo("en-US")
            Me.DsMovies1.Namespace = "http://www.tempuri.org/dsMovies.xsd"
            CType(Me.DsMovies1, System.ComponentModel.ISupportInitialize).EndInit()

        End Sub
        Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
        Protected WithEvents lblMasters As System.Web.UI.WebControls.Label
        Protected WithEvents SqlSelectCommand1 As System.Data.SqlClient.SqlCommand
        Protected WithEvents HyperLink1 As System.Web.UI.WebControls.HyperLink
        Protected WithEvents SqlInsertCommand1 As System.Data.SqlClient.SqlCommand
        Protected WithEvents SqlUpdateCommand1 As System.Data.SqlClient.SqlCommand
        Protected WithEvents SqlDeleteCommand1 As System.Data.SqlClient.SqlCommand
        Protected WithEvents HyperLink4 As System.Web.UI.WebControls.HyperLink
        Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
        ''' <summary>
        ''' The table mapping makes Fill load rows into the dataset's Movie table and makes Update
        ''' write from it. Both fill and update use SqlConnection1.
        ''' </summary>
        Protected WithEvents SqlDataAdapter1 As System.Data.SqlClient.SqlDataAdapter
        Protected WithEvents HyperLink2 As System.Web.UI.WebControls.HyperLink
        Protected WithEvents SqlConnection1 As System.Data.SqlClient.SqlConnection
        Protected WithEvents HyperLink5 As System.Web.UI.WebControls.HyperLink
        Protected WithEvents Image3 As System.Web.UI.WebControls.Image
        Protected WithEvents HyperLink9 As System.Web.UI.WebControls.HyperLink
        Protected WithEvents HyperLink3 As System.Web.UI.WebControls.HyperLink
        ''' <summary>
        ''' A new instance is created for each request, so it holds only what Page_Load filled on
        ''' that request.
        ''' </summary>
        Protected WithEvents DsMovies1 As WebApplication1.dsMovies
        Protected WithEvents HyperLink8 As System.Web.UI.WebControls.HyperLink
        Protected WithEvents HyperLink7 As System.Web.UI.WebControls.HyperLink

#End Region

        ''' <summary>
        ''' Page_Load uses SqlDataAdapter1 and DsMovies1, so InitializeComponent must run first.
        ''' Without it, Fill would fail on a null reference.
        ''' </summary>
        Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
            'CODEGEN: This method call is required by the Web Form Designer
            'Do not modify it using the code editor.
            InitializeComponent()
        End Sub

        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Fill runs on every request, postbacks included, because the dataset is not kept
            ' between requests and the grid handlers look rows up in it by MovID.
            SqlDataAdapter1.Fill(DsMovies1)
            If Not IsPostBack Then
                ' Binding only on first load lets postbacks rebuild the grid from view state, so
                ' the edit text boxes still hold the user's input when UpdateCommand reads them.
                DataGrid1.DataBind()
            End If
        End Sub

        Private Sub DataGrid1_UpdateCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.UpdateCommand
            ' The grid's data key for the clicked item is the MovID, so MovID itself is never read
            ' from an edit box.
            Dim strMovID As String = DataGrid1.DataKeys.Item(e.Item.ItemIndex).ToString()
            ' The typed row lets the assignments below use named properties. Writing DBNull is
            ' still done through the indexer.
            Dim updateRow As dsMovies.MovieRow

            Dim tb As TextBox
            Dim txtTitle As String
            Dim txtDirId As String
            Dim txtProdId As String
            Dim txtDuration As String
            Dim txtDescription As String
            Dim txtCategory As String
            Dim txtYear As String

            ' Cells 3 to 9 must match the grid's column order; moving a column changes which field
            ' each box feeds.
            tb = CType(e.Item.Cells(3).Controls(0), TextBox)
            txtTitle = tb.Text

            tb = CType(e.Item.Cells(4).Controls(0), TextBox)
            txtDirId = tb.Text

            tb = CType(e.Item.Cells(5).Controls(0), TextBox)
            txtProdId = tb.Text

            tb = CType(e.Item.Cells(6).Controls(0), TextBox)
            txtDuration = tb.Text

            tb = CType(e.Item.Cells(7).Controls(0), TextBox)
            txtDescription = tb.Text

            tb = CType(e.Item.Cells(8).Controls(0), TextBox)
            txtCategory = tb.Text

            tb = CType(e.Item.Cells(9).Controls(0), TextBox)
            txtYear = tb.Text
            ' If the row has left the database since the last Fill, this returns Nothing and the
            ' assignments below throw.
            updateRow = DsMovies1.Movie.FindByMovID(strMovID)

            ' Text fields are stored exactly as typed. An empty box gives an empty string here,
            ' not DBNull.
            updateRow.MovTitle = txtTitle
            updateRow.DirID = txtDirId
            updateRow.ProdID = txtProdId
            ' An empty box leaves the duration unknown, as the column allows; other non-numeric
            ' text makes this conversion throw. ReleaseYear does the same.
            If txtDuration = "" Then
                updateRow("Duration") = DBNull.Value
            Else
                ' CType parses the text as a number. For example, "95" stores 95 minutes.
                updateRow.Duration = CType(txtDuration, Integer)
            End If
            updateRow.Description = txtDescription
            updateRow.Category = txtCategory
            If txtYear = "" Then
                updateRow("ReleaseYear") = DBNull.Value
            Else
                updateRow.ReleaseYear = CType(txtYear, Integer)
            End If

            ' Update(DataSet) writes the default "Table", which the mapping routes to Movie. The
            ' WHERE clause compares the original values, so a row changed elsewhere matches
            ' nothing and the adapter raises a concurrency error.
            SqlDataAdapter1.Update(DsMovies1)

            ' -1 leaves edit mode.
            DataGrid1.EditItemIndex = -1
            ' Rebinding from the dataset shows the saved values. The trailing SELECT in the update
            ' command refreshed the row after the UPDATE ran.
            DataGrid1.DataBind()

        End Sub

        ''' <summary>
        ''' Finds the row in the same way as the update handler, using the data key of the clicked
        ''' item.
        ''' </summary>
        Private Sub DataGrid1_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.DeleteCommand
            Dim strMovID As String = DataGrid1.DataKeys.Item(e.Item.ItemIndex).ToString()
            Dim deleteRow As dsMovies.MovieRow
            deleteRow = DsMovies1.Movie.FindByMovID(strMovID)

            ' Delete only marks the row; the next Update sends the DELETE.
            deleteRow.Delete()
            ' Passing "Movie" as the table name reaches the same table that the update handler
            ' reaches through the default mapping. Update sends the DELETE and then accepts the
            ' change, so the row leaves the dataset before the rebind.
            SqlDataAdapter1.Update(DsMovies1, "Movie")
            DataGrid1.DataBind()
        End Sub

        ''' <summary>
        ''' The index counts items on the current page. Rebinding renders text boxes in that item's
        ''' cells, and these are what the update handler reads.
        ''' </summary>
        Private Sub DataGrid1_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.EditCommand
            DataGrid1.EditItemIndex = e.Item.ItemIndex
            DataGrid1.DataBind()
        End Sub

        ''' <summary>
        ''' Nothing in the dataset was changed while editing, so clearing the edit index and
        ''' rebinding simply discards what was typed.
        ''' </summary>
        Private Sub DataGrid1_CancelCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.CancelCommand
            DataGrid1.EditItemIndex = -1
            DataGrid1.DataBind()
        End Sub

        ''' <summary>
        ''' Page_Load does not bind on postbacks, so the new page appears only because of this
        ''' explicit rebind.
        ''' </summary>
        Private Sub DataGrid1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
            DataGrid1.CurrentPageIndex = e.NewPageIndex
            DataGrid1.DataBind()
        End Sub

        ''' <summary>
        ''' This method has no Handles clause. It runs only if the page markup wires it to a
        ''' control's click event.
        ''' </summary>
        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            SqlDataAdapter1.Update(DsMovies1, "Movie")
            DataGrid1.DataBind()
        End Sub

End Class
