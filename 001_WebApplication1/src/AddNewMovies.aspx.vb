' Web form page for adding a movie record. On the first request, Page_Load fills the producer
' dropdown from its own query. It also fills the director DataSet through the designer-built
' SqlDataAdapter1 and binds the director dropdown; postbacks skip all of this so the user's
' choices survive. Clicking the add button works out the next movie ID from the highest existing
' one, then inserts a row built from the text boxes and the two dropdown selections. Every
' database call uses the connection string kept in application state under "strConnect", and any
' failure in the add path is shown in Label8.
Imports System.Data.SqlClient
Imports System.Data

Public Class AddNewMovies
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared by every instance of this page in the process, so the ID read and the insert in
    ''' CmdAddNewMovies_Click run for one request at a time.
    ''' </summary>
    Private Shared ReadOnly NextIdLock As New Object

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SqlDataAdapter1 = New System.Data.SqlClient.SqlDataAdapter
        Me.SqlDeleteCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlConnection1 = New System.Data.SqlClient.SqlConnection
        Me.SqlInsertCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlSelectCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlUpdateCommand1 = New System.Data.SqlClient.SqlCommand
        Me.DsMovie1 = New WebApplication1.dsMovie
        Me.DsDirector_New21 = New WebApplication1.dsDirector_New2
        CType(Me.DsMovie1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DsDirector_New21, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'SqlDataAdapter1
        '
        Me.SqlDataAdapter1.DeleteCommand = Me.SqlDeleteCommand1
        Me.SqlDataAdapter1.InsertCommand = Me.SqlInsertCommand1
        Me.SqlDataAdapter1.SelectCommand = Me.SqlSelectCommand1
        Me.SqlDataAdapter1.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Director", New System.Data.Common.DataColumnMapping() {New System.Data.Common.DataColumnMapping("DirID", "DirID"), New System.Data.Common.DataColumnMapping("Director", "Director")})})
        Me.SqlDataAdapter1.UpdateCommand = Me.SqlUpdateCommand1
        '
        'SqlDeleteCommand1
        '
        Me.SqlDeleteCommand1.CommandText = "DELETE FROM Director WHERE (DirID = @Original_DirID)"
        Me.SqlDeleteCommand1.Connection = Me.SqlConnection1
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DirID", System.Data.SqlDbType.VarChar, 5, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DirID", System.Data.DataRowVersion.Original, Nothing))
        '
        'SqlConnection1
        '
        Me.SqlConnection1.ConnectionString = CStr(Application("strConnect"))
        '
        'SqlInsertCommand1
        '
        Me.SqlInsertCommand1.CommandText = "INSERT INTO Director(DirID) VALUES (@DirID); SELECT DirID, FirstName + LastName A" & _
        "S Director FROM Director WHERE (DirID = @DirID)"
        Me.SqlInsertCommand1.Connection = Me.SqlConnection1
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DirID", System.Data.SqlDbType.VarChar, 5, "DirID"))
        '
        'SqlSelectCommand1
        '
        Me.SqlSelectCommand1.CommandText = "SELECT DirID, FirstName + LastName AS Director FROM Director"
        Me.SqlSelectCommand1.Connection = Me.SqlConnection1
        '
        'SqlUpdateCommand1
        '
        Me.SqlUpdateCommand1.CommandText = "UPDATE Director SET DirID = @DirID WHERE (DirID = @Original_DirID); SELECT DirID," & _
        " FirstName + LastName AS Director FROM Director WHERE (DirID = @DirID)"
        Me.SqlUpdateCommand1.Connection = Me.SqlConnection1
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DirID", System.Data.SqlDbType.VarChar, 5, "DirID"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DirID", System.Data.SqlDbType.VarChar, 5, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DirID", System.Data.DataRowVersion.Original, Nothing))
        '
        'DsMovie1
        '
        Me.DsMovie1.DataSetName = "dsMovie"
        Me.DsMovie1.Locale = New System.Globalization.CultureInfo("en-US")
        Me.DsMovie1.Namespace = "http://www.tempuri.org/dsMovie.xsd"
        '
        'DsDirector_New21
        '
        Me.DsDirector_New21.DataSetName = "dsDirector_New2"
        Me.DsDirector_New21.Locale = New System.Globalization.CultureInfo("en-US")
        Me.DsDirector_New21.Namespace = "http://www.tempuri.org/dsDirector_New2.xsd"
        CType(Me.DsMovie1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DsDirector_New21, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub
    ''' <summary>
    ''' Runs before Page_Load, so the adapter, connection and data sets exist when Page_Load fills
    ''' them.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region " Private Vars "
    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents SqlSelectCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents SqlInsertCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents SqlUpdateCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents SqlDeleteCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents SqlDataAdapter1 As System.Data.SqlClient.SqlDataAdapter
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents CmdAddNewMovies As System.Web.UI.WebControls.Button
    Protected WithEvents DsDirectorNew1 As WebApplication1.dsMovie
    Protected WithEvents SqlConnection1 As System.Data.SqlClient.SqlConnection
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents cmbDirector As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents cmbProducer As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Image3 As System.Web.UI.WebControls.Image
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents txtDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents txtDuration As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents HyperLink8 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents txtCat As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblMasters As System.Web.UI.WebControls.Label
    Protected WithEvents HyperLink7 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents txtRelYear As System.Web.UI.WebControls.TextBox
    Protected WithEvents HyperLink3 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents txtMovie As System.Web.UI.WebControls.TextBox
    Protected WithEvents HyperLink1 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink5 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents DsMovie1 As WebApplication1.dsMovie
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents HyperLink2 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents DsDirector_New21 As WebApplication1.dsDirector_New2
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents HyperLink4 As System.Web.UI.WebControls.HyperLink

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Lists are bound only on the first request, because rebinding on a postback would reset
        ' the selected director and producer before the click handler reads them.
        If IsPostBack Then
            Return
        End If

        ' These queries use the application-wide connection string, as SqlConnection1 does.
        Dim strConnect As Object = Application("strConnect")
        Dim Sql_Conn As SqlConnection = New SqlConnection(strConnect)

        ' Fill opens and closes Sql_Conn itself when the connection starts closed, so no explicit
        ' Open or Close is needed here.
        Dim objSQLDapter As SqlDataAdapter = New SqlDataAdapter("Select ProdId,Name from Producer", Sql_Conn)
        Dim DsProducer As DataSet = New DataSet()
        objSQLDapter.Fill(DsProducer)

        cmbProducer.DataSource = DsProducer
        ' The query result lands in a table with the default name, which is passed as DataMember.
        ' Each item shows the producer Name and carries ProdId, which the click handler sends as
        ' @ProdId.
        cmbProducer.DataMember = DsProducer.Tables(0).ToString()
        cmbProducer.DataTextField = "Name"
        cmbProducer.DataValueField = "ProdId"

        cmbProducer.DataBind()

        ' Loads the Director table through the mapping set in InitializeComponent; the selected
        ' director's value later becomes @DirId.
        SqlDataAdapter1.Fill(DsDirector_New21)

        cmbDirector.DataBind()

    End Sub

    Private Sub CmdAddNewMovies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddNewMovies.Click
        Dim String_Connect As String = Application("strConnect")
        Dim Sql_Connection As SqlConnection = New SqlConnection(String_Connect)
        Dim MovieId As String

        Try

            Dim Sql_Command As SqlCommand
            Dim Sql_Commandstring As String
            Dim prmMovieId As SqlParameter
            Dim prmMovieTitle As SqlParameter
            Dim prmDirId As SqlParameter
            Dim prmProdId As SqlParameter
            Dim prmDuration As SqlParameter
            Dim prmDescription As SqlParameter
            Dim prmCategory As SqlParameter
            Dim prmReleaseYear As SqlParameter
            Dim Sql_DataReader As SqlDataReader


            ' Hides any error message left from an earlier failed attempt.
            Label8.Visible = False
            ' One request at a time reads the highest number and inserts the next one, so requests at
            ' the same moment get different IDs.
            SyncLock NextIdLock
                Sql_Connection.Open()

                ' SQL SUBSTRING is 1-based, so this takes the four characters after the leading
                ' letter, and ISNULL turns the NULL maximum of an empty table into 0. An ID with
                ' non-digits in those positions makes CONVERT fail, and the error reaches the
                ' Catch.
                Sql_Command = New SqlCommand("Select IsNull(Max(convert(int,substring(MovID,2,4))),0)+1 as MovieId from Movie", Sql_Connection)
                ' An aggregate query without GROUP BY returns exactly one row, so the loop below
                ' assigns MovieId once.
                Sql_DataReader = Sql_Command.ExecuteReader(CommandBehavior.SingleRow)


                While Sql_DataReader.Read()
                    MovieId = Sql_DataReader.GetInt32(0).ToString()
                End While

                ' The highest MovID "M0012" gives 12 + 1 = 13, which becomes "M0013"; on an empty
                ' table the result is "M0001".
                MovieId = "M" & MovieId.PadLeft(4, "0"c)

                ' Closing the connection also ends the reader, which would otherwise keep the
                ' connection busy for the insert command.
                Sql_Connection.Close()

                ' The INSERT names no columns, so it relies on Movie's column order matching these
                ' eight parameters.
                Sql_Commandstring = "insert into Movie values (@MovieId, @MovTitle, @DirId,@ProdId,@Duration,@Description,@Category,@ReleaseYear);"
                Sql_Connection.Open()

                Sql_Command = New SqlCommand(Sql_Commandstring, Sql_Connection)

                prmMovieId = New SqlParameter("@MovieId", SqlDbType.VarChar, 11)
                prmMovieId.Value = MovieId
                Sql_Command.Parameters.Add(prmMovieId)

                prmMovieTitle = New SqlParameter("@MovTitle", SqlDbType.VarChar, 40)
                prmMovieTitle.Value = txtMovie.Text
                Sql_Command.Parameters.Add(prmMovieTitle)

                prmDirId = New SqlParameter("@DirId", SqlDbType.VarChar, 20)
                ' On postback the dropdown's selection is restored from view state, so this is the
                ' director the user picked.
                prmDirId.Value = cmbDirector.SelectedItem.Value
                Sql_Command.Parameters.Add(prmDirId)

                prmProdId = New SqlParameter("@ProdId", SqlDbType.VarChar, 20)
                prmProdId.Value = cmbProducer.SelectedItem.Value
                Sql_Command.Parameters.Add(prmProdId)

                prmDuration = New SqlParameter("@Duration", SqlDbType.Int, 4)
                ' The text goes into an Int parameter and is converted when the command runs;
                ' non-numeric text raises an error that the Catch shows.
                prmDuration.Value = txtDuration.Text
                Sql_Command.Parameters.Add(prmDuration)

                prmDescription = New SqlParameter("@Description", SqlDbType.VarChar, 40)
                prmDescription.Value = txtDesc.Text
                Sql_Command.Parameters.Add(prmDescription)

                prmCategory = New SqlParameter("@Category", SqlDbType.VarChar, 40)
                prmCategory.Value = txtCat.Text
                Sql_Command.Parameters.Add(prmCategory)

                prmReleaseYear = New SqlParameter("@ReleaseYear", SqlDbType.Int, 4)
                prmReleaseYear.Value = txtRelYear.Text
                Sql_Command.Parameters.Add(prmReleaseYear)

                Sql_Command.ExecuteNonQuery()
            End SyncLock

            ' Sql_Command.Connection is Sql_Connection, so this closes the connection used for the
            ' insert.
            Sql_Command.Connection.Close()


        Catch ex As Exception

            ' Close on a connection that is already closed does nothing, so this works whichever
            ' step failed. SyncLock has already released the lock as the exception left it.
            Sql_Connection.Close()
            Label8.Visible = True
            ' The exception message is shown to the user as is.
            Label8.Text = ex.Message
        End Try

    End Sub

End Class
