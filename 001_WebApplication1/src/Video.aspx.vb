Option Strict On
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

''' <summary>
''' Shows the Video table in a paged grid and lets the user edit or delete rows, saving each change
''' back to the database. Init builds one adapter whose select, insert, update and delete commands
''' share one connection, whose string comes from the "strConnect" application value. Each request
''' then refills the typed dataset, and each grid handler finds the row by the clicked item's data
''' key, changes it in the dataset, sends it through the adapter and rebinds. A failed save is shown
''' in the error label instead of escaping the page.
''' </summary>
Public Class Video
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

    Protected WithEvents DsVideo1 As dsVideo
    Protected WithEvents lblMasters As System.Web.UI.WebControls.Label
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' The dataset that Page_Load fills and that the delete and update handlers change and save.
    ''' </summary>
    Protected WithEvents DsVideo2 As dsVideo
    Protected WithEvents HyperLink1 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents SqlSelectCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents SqlInsertCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents SqlUpdateCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents HyperLink4 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents SqlDeleteCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Its table mapping sends the result set named "Table" to the dataset's Video table. Its
    ''' update and delete commands match a row on all four original values, and treat MovID as
    ''' matching when both values are null.
    ''' </summary>
    Protected WithEvents SqlDataAdapter1 As System.Data.SqlClient.SqlDataAdapter
    Protected WithEvents HyperLink2 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents SqlConnection1 As System.Data.SqlClient.SqlConnection
    Protected WithEvents HyperLink5 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents Image3 As System.Web.UI.WebControls.Image
    Protected WithEvents HyperLink9 As System.Web.UI.WebControls.HyperLink
    ''' <summary>
    ''' Made visible with the exception message when a delete or update fails.
    ''' </summary>
    Protected WithEvents lblError As System.Web.UI.WebControls.Label
    Protected WithEvents HyperLink8 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink3 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink7 As System.Web.UI.WebControls.HyperLink

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SqlDataAdapter1 = New System.Data.SqlClient.SqlDataAdapter
        Me.SqlDeleteCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlConnection1 = New System.Data.SqlClient.SqlConnection
        Me.SqlInsertCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlSelectCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlUpdateCommand1 = New System.Data.SqlClient.SqlCommand
        Me.DsVideo2 = New WebApplication1.dsVideo
        CType(Me.DsVideo2, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'SqlDataAdapter1
        '
        Me.SqlDataAdapter1.DeleteCommand = Me.SqlDeleteCommand1
        Me.SqlDataAdapter1.InsertCommand = Me.SqlInsertCommand1
        Me.SqlDataAdapter1.SelectCommand = Me.SqlSelectCommand1
        Me.SqlDataAdapter1.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Video", New System.Data.Common.DataColumnMapping() {New System.Data.Common.DataColumnMapping("VideoID", "VideoID"), New System.Data.Common.DataColumnMapping("MovID", "MovID"), New System.Data.Common.DataColumnMapping("Format", "Format"), New System.Data.Common.DataColumnMapping("Price", "Price")})})
        Me.SqlDataAdapter1.UpdateCommand = Me.SqlUpdateCommand1
        '
        'SqlDeleteCommand1
        '
        Me.SqlDeleteCommand1.CommandText = "DELETE FROM Video WHERE (VideoID = @Original_VideoID) AND (Format = @Original_For" & _
        "mat) AND (MovID = @Original_MovID OR @Original_MovID IS NULL AND MovID IS NULL) " & _
        "AND (Price = @Original_Price)"
        Me.SqlDeleteCommand1.Connection = Me.SqlConnection1
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_VideoID", System.Data.SqlDbType.NChar, 5, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "VideoID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Format", System.Data.SqlDbType.NChar, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Format", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_MovID", System.Data.SqlDbType.NChar, 5, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "MovID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Price", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Price", System.Data.DataRowVersion.Original, Nothing))
        '
        'SqlConnection1
        '
        Me.SqlConnection1.ConnectionString = CStr(Application("strConnect"))
        '
        'SqlInsertCommand1
        '
        Me.SqlInsertCommand1.CommandText = "INSERT INTO Video(VideoID, MovID, Format, Price) VALUES (@VideoID, @MovID, @Form" & _
        "at, @Price); SELECT VideoID, MovID, Format, Price FROM Video WHERE (VideoID = @V" & _
        "ideoID)"
        Me.SqlInsertCommand1.Connection = Me.SqlConnection1
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@VideoID", System.Data.SqlDbType.NChar, 5, "VideoID"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@MovID", System.Data.SqlDbType.NChar, 5, "MovID"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Format", System.Data.SqlDbType.NChar, 4, "Format"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Price", System.Data.SqlDbType.Money, 8, "Price"))
        '
        'SqlSelectCommand1
        '
        Me.SqlSelectCommand1.CommandText = "SELECT VideoID, MovID, Format, Price FROM Video"
        Me.SqlSelectCommand1.Connection = Me.SqlConnection1
        '
        'SqlUpdateCommand1
        '
        Me.SqlUpdateCommand1.CommandText = "UPDATE Video SET VideoID = @VideoID, MovID = @MovID, Format = @Format, Price = @P" & _
        "rice WHERE (VideoID = @Original_VideoID) AND (Format = @Original_Format) AND (Mo" & _
        "vID = @Original_MovID OR @Original_MovID IS NULL AND MovID IS NULL) AND (Price =" & _
        " @Original_Price); SELECT VideoID, MovID, Format, Price FROM Video WHERE (VideoI" & _
        "D = @VideoID)"
        Me.SqlUpdateCommand1.Connection = Me.SqlConnection1
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@VideoID", System.Data.SqlDbType.NChar, 5, "VideoID"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@MovID", System.Data.SqlDbType.NChar, 5, "MovID"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Format", System.Data.SqlDbType.NChar, 4, "Format"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Price", System.Data.SqlDbType.Money, 8, "Price"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_VideoID", System.Data.SqlDbType.NChar, 5, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "VideoID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Format", System.Data.SqlDbType.NChar, 4, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Format", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_MovID", System.Data.SqlDbType.NChar, 5, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "MovID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Price", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Price", System.Data.DataRowVersion.Original, Nothing))
        '
        'DsVideo2
        '
        Me.DsVideo2.DataSetName = "dsVideo"
        Me.DsVideo2.Locale = New System.Globalization.CultureInfo("en-US")
        Me.DsVideo2.Namespace = "http://www.tempuri.org/dsVideo.xsd"
        CType(Me.DsVideo2, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

    ''' <summary>
    ''' Runs before Load, so the adapter and dataset exist by the time Page_Load calls Fill.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Fill runs on every request, postbacks included, so the handlers below can find rows by key.
    ''' Load fires before postback events, so the Fill must stay here.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        SqlDataAdapter1.Fill(DsVideo2)

        ' On postback the grid restores itself from view state, and each handler rebinds after
        ' changing it.
        If Not Page.IsPostBack Then
            DataGrid1.DataBind()
        End If

    End Sub

    Private Sub DataGrid1_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.DeleteCommand

        Try

            ' The grid's data keys are indexed by position on the current page, and the key is
            ' passed to FindByVideoID, so the key field must hold VideoID.
            Dim rowKey As String = DataGrid1.DataKeys(e.Item.ItemIndex).ToString()
            Dim Video As dsVideo.VideoRow = DsVideo2.Video.FindByVideoID(rowKey)
            ' If no row has that key, FindByVideoID returns Nothing and this line throws into the
            ' catch below.
            Video.Delete()
            ' Delete only marks the row. Update sends the DELETE, matched on the original values
            ' like the update.
            SqlDataAdapter1.Update(DsVideo2, "Video")
            ' The row is gone after a successful save, so rebinding drops it from the grid.
            DataGrid1.DataBind()

        Catch err As Exception

            ' The dataset is refilled on the next request, so nothing from the failed delete
            ' carries over.
            lblError.Visible = True
            lblError.Text = err.Message

        End Try

    End Sub

    Private Sub DataGrid1_CancelCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.CancelCommand

        ' -1 means no row is in edit mode.
        DataGrid1.EditItemIndex = -1
        ' Rebinding from the freshly filled dataset discards whatever was typed into the text
        ' boxes.
        DataGrid1.DataBind()

    End Sub


    Private Sub DataGrid1_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.EditCommand

        ' ItemIndex is the row's position on the current page, not in the table.
        DataGrid1.EditItemIndex = e.Item.ItemIndex
        ' Rebinding is what renders text boxes in place of labels for the chosen row.
        DataGrid1.DataBind()

    End Sub


    Private Sub DataGrid1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' Without rebinding, the grid would still show the rows of the old page.
        DataGrid1.DataBind()

    End Sub

    Private Sub DataGrid1_UpdateCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.UpdateCommand

        Try

            ' Same key lookup as the delete handler.
            Dim rowKey As String = DataGrid1.DataKeys(e.Item.ItemIndex).ToString()
            Dim Video As dsVideo.VideoRow

            Dim txtMovID, txtFormat, txtPrice As TextBox
            Dim myMovID, myFormat, myPrice As String


            ' Cells 3 to 5 follow the grid's column order, and Controls(0) is the text box shown
            ' in edit mode.
            txtMovID = CType(e.Item.Cells(3).Controls(0), TextBox)
            ' The text is stored as typed, so an empty box saves an empty string rather than null.
            myMovID = txtMovID.Text

            txtFormat = CType(e.Item.Cells(4).Controls(0), TextBox)
            myFormat = txtFormat.Text

            txtPrice = CType(e.Item.Cells(5).Controls(0), TextBox)
            myPrice = txtPrice.Text

            ' A missing key gives Nothing here, and the assignment below then throws into the
            ' catch.
            Video = DsVideo2.Video.FindByVideoID(rowKey)
            Video.MovID = myMovID
            Video.Format = myFormat
            ' An empty or non-numeric price throws here, before anything is written.
            Video.Price = CType(myPrice, Decimal)


            ' Update(DataSet) writes the default "Table", which the adapter maps to Video. Its
            ' UPDATE matches every original column, so a row changed elsewhere since Fill makes it
            ' throw and ends in the catch.
            SqlDataAdapter1.Update(DsVideo2)
            ' This runs only on success, so a failed save leaves the row in edit mode.
            DataGrid1.EditItemIndex = -1
            ' Rebinding shows the saved values, since the update command's trailing SELECT reads
            ' the row back after the write.
            DataGrid1.DataBind()

        Catch err As Exception

            lblError.Visible = True
            lblError.Text = err.Message

        End Try

    End Sub


End Class
