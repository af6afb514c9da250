Imports System.Web.UI.WebControls
''' <summary>
''' Shows the Producer table in a paged DataGrid and lets the user edit or delete rows. On every
''' request, Page_Load fills a fresh dataset through the adapter. The grid handlers then either
''' change the page or edit index and rebind, or find the clicked row by its ProdID, change it, and
''' send the change back with the adapter's Update. The delete and update SQL match on both the
''' original ProdID and the original Name. If the row changed in the database after the fill, no row
''' matches and the adapter raises a concurrency error.
''' </summary>
Public Class Producer1
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SqlDataAdapter1 = New System.Data.SqlClient.SqlDataAdapter
        Me.SqlDeleteCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlConnection1 = New System.Data.SqlClient.SqlConnection
        Me.SqlInsertCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlSelectCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlUpdateCommand1 = New System.Data.SqlClient.SqlCommand
        Me.DsProducer1 = New WebApplication1.dsProducer
        CType(Me.DsProducer1, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'SqlDataAdapter1
        '
        Me.SqlDataAdapter1.DeleteCommand = Me.SqlDeleteCommand1
        Me.SqlDataAdapter1.InsertCommand = Me.SqlInsertCommand1
        Me.SqlDataAdapter1.SelectCommand = Me.SqlSelectCommand1
        Me.SqlDataAdapter1.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Producer", New System.Data.Common.DataColumnMapping() {New System.Data.Common.DataColumnMapping("ProdID", "ProdID"), New System.Data.Common.DataColumnMapping("Name", "Name")})})
        Me.SqlDataAdapter1.UpdateCommand = Me.SqlUpdateCommand1
        '
        'SqlDeleteCommand1
        '
        Me.SqlDeleteCommand1.CommandText = "DELETE FROM Producer WHERE (ProdID = @Original_ProdID) AND (Name = @Original_Name)"
        Me.SqlDeleteCommand1.Connection = Me.SqlConnection1
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_ProdID", System.Data.SqlDbType.NVarChar, 5, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "ProdID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Name", System.Data.SqlDbType.NVarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Name", System.Data.DataRowVersion.Original, Nothing))
        '
        'SqlConnection1
        '
        Me.SqlConnection1.ConnectionString = CStr(Application("strConnect"))
        '
        'SqlInsertCommand1
        '
        Me.SqlInsertCommand1.CommandText = "INSERT INTO Producer(ProdID, Name) VALUES (@ProdID, @Name); SELECT ProdID, Name F" & _
        "ROM Producer WHERE (ProdID = @ProdID)"
        Me.SqlInsertCommand1.Connection = Me.SqlConnection1
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@ProdID", System.Data.SqlDbType.NVarChar, 5, "ProdID"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Name", System.Data.SqlDbType.NVarChar, 25, "Name"))
        '
        'SqlSelectCommand1
        '
        Me.SqlSelectCommand1.CommandText = "SELECT ProdID, Name FROM Producer"
        Me.SqlSelectCommand1.Connection = Me.SqlConnection1
        '
        'SqlUpdateCommand1
        '
        Me.SqlUpdateCommand1.CommandText = "UPDATE Producer SET ProdID = @ProdID, Name = @Name WHERE (ProdID = @Original_Prod" & _
        "ID) AND (Name = @Original_Name); SELECT ProdID, Name FROM Producer WHERE (ProdID" & _
        " = @ProdID)"
        Me.SqlUpdateCommand1.Connection = Me.SqlConnection1
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@ProdID", System.Data.SqlDbType.NVarChar, 5, "ProdID"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Name", System.Data.SqlDbType.NVarChar, 25, "Name"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_ProdID", System.Data.SqlDbType.NVarChar, 5, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "ProdID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Name", System.Data.SqlDbType.NVarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Name", System.Data.DataRowVersion.Original, Nothing))
        '
        'DsProducer1
        '
        Me.DsProducer1.DataSetName = "dsProducer"
        Me.DsProducer1.Locale = New System.Globalization.CultureInfo("en-US")
        Me.DsProducer1.Namespace = "http://www.tempuri.org/dsProducer.xsd"
        CType(Me.DsProducer1, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

    Protected WithEvents DsProducer1 As WebApplication1.dsProducer
    Protected WithEvents SqlSelectCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents SqlInsertCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents SqlUpdateCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents SqlDeleteCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' The adapter's four commands all use SqlConnection1, whose connection string is read from
    ''' application state when the page initializes.
    ''' </summary>
    Protected WithEvents SqlDataAdapter1 As System.Data.SqlClient.SqlDataAdapter
    Protected WithEvents SqlConnection1 As System.Data.SqlClient.SqlConnection

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.
    'Do not modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The fill runs on postbacks too, so the delete and update handlers can find rows in the
        ' dataset; skipping it would leave FindByProdID with an empty table.
        SqlDataAdapter1.Fill(DsProducer1)

        If Not IsPostBack Then
            DataGrid1.DataBind()
        End If
    End Sub

    Private Sub DataGrid1_PageIndexChanged(ByVal source As Object,  _
                     ByVal e As System.Web.UI.WebControls. _
                     DataGridPageChangedEventArgs) _
                     Handles DataGrid1.PageIndexChanged
        ' The new index is set before rebinding so the grid renders the requested page.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        DataGrid1.DataBind()
    End Sub

    Private Sub DataGrid1_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.DeleteCommand
        Dim ProdID As String = DataGrid1.DataKeys(e.Item.ItemIndex).ToString()
        Dim mRow As dsProducer.ProducerRow
        mRow = DsProducer1.Producer.FindByProdID(ProdID)
        mRow.Delete()
        SqlDataAdapter1.Update(DsProducer1, "Producer")

        DataGrid1.DataBind()

    End Sub

    Private Sub DataGrid1_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.EditCommand
        DataGrid1.EditItemIndex = e.Item.ItemIndex
        DataGrid1.DataBind()
    End Sub


    Private Sub DataGrid1_CancelCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.CancelCommand
        ' An edit index of -1 takes the grid out of edit mode.
        DataGrid1.EditItemIndex = -1
        DataGrid1.DataBind()
    End Sub

    Private Sub DataGrid1_UpdateCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.UpdateCommand

        Dim ProdID As String =  _
           DataGrid1.DataKeys(e.Item.ItemIndex).ToString()

        ' The edited name is taken from the first control of the fourth cell, which is the TextBox
        ' in edit mode; reordering the grid columns would break this cast.
        Dim txtName As TextBox = CType(e.Item.Cells(3).Controls(0), TextBox)
        Dim strName As String = txtName.Text

        ' Find the row to update
        Dim mRow As dsProducer.ProducerRow
        mRow = DsProducer1.Producer.FindByProdID(ProdID)

        ' Update that row
        mRow.ProdID = ProdID
        mRow.Name = strName

        ' With no table name given, Update uses the "Table" mapping set up in InitializeComponent,
        ' which points at Producer.
        SqlDataAdapter1.Update(DsProducer1)

        ' Rebind the DataGrid1 to this data source
        DataGrid1.EditItemIndex = -1
        DataGrid1.DataBind()

    End Sub
End Class
