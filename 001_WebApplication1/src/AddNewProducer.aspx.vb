Imports System.Data.SqlClient

Public Class AddNewProducer
    Inherits System.Web.UI.Page
    Private Shared ReadOnly NextIdLock As New Object

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents HyperLink2 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink4 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
    End Sub
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents HyperLink1 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblMasters As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label

    Private Sub CmdAddNewProducer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddNewProducer.Click
        Dim ProducerId, Name As String
        Dim strConnect As String = Application("strConnect")
        Dim strQuery As String
        Dim oCmd As SqlCommand
        Dim oDataReader As SqlDataReader
        Dim oConn As New SqlConnection(strConnect)
        Try
            lblError.Visible = False
            ' One request at a time reads the highest number and inserts the next one, so requests at
            ' the same moment get different IDs.
            SyncLock NextIdLock
                oConn.Open()
                ' Reads the four characters after the one-letter prefix as a number and adds one. An
                ' empty table gives 1. If the highest ProdID is P0012, this yields 13.
                oCmd = New SqlCommand("Select IsNull(Max(convert(int,substring(ProdID,2,4))),0)+1 as ProducerId from Producer", oConn)
                oDataReader = oCmd.ExecuteReader(CommandBehavior.SingleRow)
                While oDataReader.Read()
                    ProducerId = oDataReader.GetInt32(0).ToString()
                End While
                ' The number is padded to four digits after the prefix, so 13 becomes P0013 and 100
                ' becomes P0100.
                ProducerId = "P" + ProducerId.PadLeft(4, "0"c)
                ' Closing the connection also ends the open reader, which must be gone before another
                ' command runs on this connection.
                oConn.Close()
                ' Values go in the table's column order: code, then name.
                strQuery = "insert into Producer values (@ProdId, @Name);"
                oConn.Open()
                oCmd = New SqlCommand(strQuery, oConn)
                oCmd.Parameters.Add(New SqlParameter("@ProdId", SqlDbType.VarChar, 11))
                oCmd.Parameters("@ProdId").Value = ProducerId
                oCmd.Parameters.Add(New SqlParameter("@Name", SqlDbType.VarChar, 40))
                oCmd.Parameters("@Name").Value = txtName.Text
                oCmd.ExecuteNonQuery()
            End SyncLock
            oCmd.Connection.Close()
            lblError.Visible = True
            lblError.Text = "Producer Added Successfully"
        Catch err As Exception
            oConn.Close()
            lblError.Visible = True
            lblError.Text = err.Message
        End Try
    End Sub
End Class
