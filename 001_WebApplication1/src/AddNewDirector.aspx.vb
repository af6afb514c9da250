' An ASP.NET page that adds one director row. When the add button is clicked, it reads the
' connection string from application state, works out the next director ID from the highest number
' among the existing IDs, and inserts the form's values through parameters. The ID read and the
' insert both happen inside one shared lock. The label reports either success or the message of
' any exception thrown along the way.
Imports System.Data
Imports System.Data.SqlClient
Public Class AddNewDirector
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Because this is Shared, every page instance in the application domain locks the same object,
    ''' so the lock only orders requests handled by this process.
    ''' </summary>
    Private Shared ReadOnly NextIdLock As New Object

#Region " Web Form Designer Generated Code "

    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RequiredFieldValidator2 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RequiredFieldValidator3 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents CmdAddNewDir As System.Web.UI.WebControls.Button
    Protected WithEvents CompareValidator1 As System.Web.UI.WebControls.CompareValidator
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents LblDOB As System.Web.UI.WebControls.Label
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents Image3 As System.Web.UI.WebControls.Image
    Protected WithEvents lblError As System.Web.UI.WebControls.Label
    Protected WithEvents LblBackground As System.Web.UI.WebControls.Label
    Protected WithEvents HyperLink8 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents LblFName As System.Web.UI.WebControls.Label
    Protected WithEvents HyperLink7 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents LblLName As System.Web.UI.WebControls.Label
    Protected WithEvents HyperLink3 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink5 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink2 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents txtFName As System.Web.UI.WebControls.TextBox
    Protected WithEvents HyperLink4 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents txtBGround As System.Web.UI.WebControls.TextBox
    Protected WithEvents HyperLink1 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents txtDOB As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblMasters As System.Web.UI.WebControls.Label
    Protected WithEvents txtLName As System.Web.UI.WebControls.TextBox

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub CmdAddNewDir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdAddNewDir.Click
        Dim strConnection As String = CType(Application("strConnect"), String)
        Dim Con As New SqlConnection(strConnection)


        Dim NextDirId As String
        Try

            'Next director Id
            lblError.Visible = False
            ' One request at a time reads the highest number and inserts the next one, so requests at
            ' the same moment get different IDs.
            SyncLock NextIdLock
                Con.Open()

                ' Characters two to five of each DirID are turned into an int, and IsNull makes an
                ' empty table yield 0. So the first director gets 1, and highest D0041 gives 42.
                ' Any DirID whose characters there aren't numeric makes the convert throw, and the
                ' catch below then shows the error.
                Dim SelCommand As New SqlCommand("Select IsNull(Max(convert(int,substring(DirID,2,4))),0)+1 as DirId from Director", Con)

                ' An aggregate query always returns exactly one row, so the loop below assigns
                ' NextDirId once.
                Dim SelReader As SqlDataReader = SelCommand.ExecuteReader(CommandBehavior.SingleRow)

                While SelReader.Read
                    NextDirId = SelReader.GetInt32(0).ToString

                End While

                ' The number is padded to four digits after the D, so 13 becomes D0013.
                NextDirId = "D" & NextDirId.PadLeft(4, "0"c)
                ' The connection is closed and reopened inside the lock, so no other request in
                ' this process can read the same maximum before this insert runs.
                Con.Close()


                ' The insert names no columns, so the table's column order must be ID, first name,
                ' last name, date of birth, background.
                Dim lstrSql As String = "insert into Director values (@DirId, @FirstName,@LastName,@DOB,@BackGround);"
                Con.Open()

                Dim iCmd As New SqlCommand(lstrSql, Con)

                iCmd.Parameters.Add(New SqlParameter("@DirId", SqlDbType.VarChar, 11))
                iCmd.Parameters("@DirId").Value = NextDirId

                iCmd.Parameters.Add(New SqlParameter("@FirstName", SqlDbType.VarChar, 40))
                iCmd.Parameters("@FirstName").Value = txtFName.Text

                iCmd.Parameters.Add(New SqlParameter("@LastName", SqlDbType.VarChar, 40))
                iCmd.Parameters("@LastName").Value = txtLName.Text

                iCmd.Parameters.Add(New SqlParameter("@DOB", SqlDbType.DateTime, 8))
                ' The date is passed as text to a DateTime parameter and converted only when the
                ' command runs, so text that can't be converted makes ExecuteNonQuery throw.
                iCmd.Parameters("@DOB").Value = txtDOB.Text

                iCmd.Parameters.Add(New SqlParameter("@BackGround", SqlDbType.VarChar, 255))
                iCmd.Parameters("@BackGround").Value = txtBGround.Text


                iCmd.ExecuteNonQuery()
                iCmd.Connection.Close()
            End SyncLock
            ' The same label serves for both success and failure, and it was hidden at the start
            ' of the click.
            lblError.Visible = True
            lblError.Text = "Director Added Successfully"
        Catch objExp As Exception

            ' Close does nothing on a connection that is already closed, so this is harmless
            ' whichever step failed. Leaving SyncLock through the exception has already released
            ' the lock.
            Con.Close()
            lblError.Visible = True
            lblError.Text = objExp.Message
        End Try
    End Sub
End Class
