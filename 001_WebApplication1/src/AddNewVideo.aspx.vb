Imports System.Data.SqlClient

Public Class AddNewVideo
    Inherits System.Web.UI.Page
    Private Shared ReadOnly NextIdLock As New Object

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents lblError As System.Web.UI.WebControls.Label
    Protected WithEvents HyperLink4 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink8 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink7 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink3 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink2 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink5 As System.Web.UI.WebControls.HyperLink

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        ' The list is bound only on the first request; on a postback it is kept from ViewState,
        ' and rebinding here would reset the chosen movie before the click handler reads it.
        If IsPostBack Then
            Return
        End If
        Dim strConnect
        strConnect = Application("strConnect")
        Dim oConn As New SqlConnection(strConnect)
        Dim oAdp As SqlDataAdapter
        Dim oDs As DataSet
        Dim strQuery As String
        ' Fill opens and closes the connection itself. The list shows MovTitle and posts MovId as
        ' each item's value.
        oAdp = New SqlDataAdapter("Select MovId,MovTitle from Movie", oConn)
        oDs = New DataSet()
        oAdp.Fill(oDs)
        cmbMovie.DataSource = oDs
        cmbMovie.DataMember = oDs.Tables(0).ToString()
        cmbMovie.DataTextField = "MovTitle"
        cmbMovie.DataValueField = "MovId"
        cmbMovie.DataBind()
    End Sub

    Private Sub CmdAddNewVideo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddNewVideo.Click
        Dim strConnect As String = Application("strConnect")
        Dim strQuery As String
        Dim oCmd As SqlCommand
        Dim oConn As New SqlConnection(strConnect)
        Dim oDataReader As SqlDataReader
        Dim VideoId As String

        Try
            lblError.Visible = False
            ' One request at a time reads the highest number and inserts the next one, so requests at
            ' the same moment get different IDs.
            SyncLock NextIdLock
                oConn.Open()
                ' Same scheme as producer codes: the four characters after the prefix, plus one, or 1
                ' for an empty table. A highest VideoID of V0041 gives 42, stored as V0042.
                oCmd = New SqlCommand("Select IsNull(Max(convert(int,substring(VideoID,2,4))),0)+1 as VideoId from Video", oConn)
                oDataReader = oCmd.ExecuteReader(CommandBehavior.SingleRow)
                While oDataReader.Read()
                    VideoId = oDataReader.GetInt32(0).ToString()
                End While
                VideoId = "V" + VideoId.PadLeft(4, "0"c)
                ' Ends the reader so the insert can run on this connection.
                oConn.Close()
                ' Values follow the Video table's column order: code, movie, format, price.
                strQuery = "insert into Video values (@VideoId, @MovId,@Format,@Price);"
                oConn.Open()
                oCmd = New SqlCommand(strQuery, oConn)
                oCmd.Parameters.Add(New SqlParameter("@VideoId", SqlDbType.VarChar, 11))
                oCmd.Parameters("@VideoId").Value = VideoId
                oCmd.Parameters.Add(New SqlParameter("@MovId", SqlDbType.VarChar, 40))
                ' With no movies listed, SelectedItem is Nothing, and this throws into the catch
                ' below.
                oCmd.Parameters("@MovId").Value = cmbMovie.SelectedItem.Value
                oCmd.Parameters.Add(New SqlParameter("@Format", SqlDbType.VarChar, 40))
                oCmd.Parameters("@Format").Value = txtFormat.Text
                oCmd.Parameters.Add(New SqlParameter("@Price", SqlDbType.Money, 8))
                ' The text is converted to money only when the command runs. Text that does not
                ' convert ends up in the catch.
                oCmd.Parameters("@Price").Value = txtPrice.Text
                oCmd.ExecuteNonQuery()
            End SyncLock
            oCmd.Connection.Close()
            lblError.Visible = True
            lblError.Text = "Video Added Successfully"
        Catch err As Exception
            oConn.Close()
            lblError.Visible = True
            lblError.Text = err.Message
        End Try

    End Sub
End Class
