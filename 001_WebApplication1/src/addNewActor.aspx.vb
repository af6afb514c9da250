' Adds an actor record from a web form. When the add button is clicked, the page reads the
' connection string from Application state and computes the next actor ID from existing Actor
' rows. It then inserts the first name, last name, date of birth and background typed into the
' form under that ID. The ID lookup and the insert run together inside one shared lock, and
' lblError shows either a success message or the exception's message.
Imports System.Data.SqlClient
Public Class AddNewActor
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared by every instance of the page in the process, so all requests handled by this
    ''' application wait on the same lock object.
    ''' </summary>
    Private Shared ReadOnly NextIdLock As New Object

    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents CmdAddNewActor As System.Web.UI.WebControls.Button
    Protected WithEvents RequiredFieldValidator2 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RequiredFieldValidator3 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents CompareValidator1 As System.Web.UI.WebControls.CompareValidator
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents Image3 As System.Web.UI.WebControls.Image
    Protected WithEvents LblDOB As System.Web.UI.WebControls.Label
    Protected WithEvents lblError As System.Web.UI.WebControls.Label
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents LblBackground As System.Web.UI.WebControls.Label
    Protected WithEvents HyperLink8 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents LblFName As System.Web.UI.WebControls.Label
    Protected WithEvents HyperLink7 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents LblLName As System.Web.UI.WebControls.Label
    Protected WithEvents HyperLink3 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink5 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink2 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents txtFname As System.Web.UI.WebControls.TextBox
    Protected WithEvents HyperLink4 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents txtBGround As System.Web.UI.WebControls.TextBox
    Protected WithEvents HyperLink1 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents txtDOB As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblMasters As System.Web.UI.WebControls.Label
    Protected WithEvents txtLname As System.Web.UI.WebControls.TextBox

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

    ''' <summary>
    ''' Nothing runs on load; all the work happens in the button's click handler.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

    End Sub

    ''' <summary>
    ''' Any exception from connecting, reading or inserting is caught below, and its message
    ''' replaces the success text.
    ''' </summary>
    Private Sub CmdAddNewActor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdAddNewActor.Click
        Try
            Dim dbConnection As SqlConnection
            Dim sqlInsert As String
            Dim dbCommand As SqlCommand
            Dim sqlselect As String
            Dim sqlReader As SqlDataReader
            Dim sqlconnect As String
            Dim myselectCommand As SqlCommand
            Dim StrActorID As String

            ' The connection string is kept in Application state under "strConnect"; if it is
            ' missing, opening the connection fails and the Catch reports it.
            sqlconnect = CType(Application("strConnect"), String)
            dbConnection = New SqlConnection(sqlconnect)
            ' One request at a time reads the highest number and inserts the next one, so requests at
            ' the same moment get different IDs.
            SyncLock NextIdLock
                dbConnection.Open()

                ' SUBSTRING is 1-based, so this takes the four characters after the leading
                ' letter, converts them to int, and adds one to the maximum; IsNull makes an empty
                ' table yield 1. For example, a highest ID of A0012 gives 12 + 1 = 13.
                sqlselect = "Select IsNull(Max(convert(int,substring(ActorID,2,4))),0)+1 as ActorId from Actor"
                myselectCommand = New SqlCommand(sqlselect, dbConnection)
                sqlReader = myselectCommand.ExecuteReader(CommandBehavior.SingleRow)

                ' The aggregate query always returns exactly one row, so this loop sets StrActorID
                ' once.
                While sqlReader.Read()
                    StrActorID = sqlReader.GetInt32(0).ToString
                End While
                ' The new ID is "A" plus the number padded to four digits, so 13 becomes A0013 and 1
                ' becomes A0001.
                StrActorID = "A" + StrActorID.PadLeft(4, "0"c)
                ' Closing the connection also ends the open reader, which must happen before
                ' another command can run; the reopen below is still inside the lock.
                dbConnection.Close()

                ' The insert has no column list, so the values must follow the table's column
                ' order: ID, first name, last name, date of birth, background.
                sqlInsert = "insert into Actor values (@ActorId, @FName, @LName,@DOB, @Background);"
                dbConnection.Open()
                dbCommand = New SqlCommand(sqlInsert, dbConnection)


                dbCommand.Parameters.Add(New SqlParameter("@ActorId", SqlDbType.VarChar, 11))
                dbCommand.Parameters("@ActorId").Value = StrActorID
                dbCommand.Parameters.Add(New SqlParameter("@FName", SqlDbType.VarChar, 40))
                dbCommand.Parameters("@FName").Value = txtFname.Text
                dbCommand.Parameters.Add(New SqlParameter("@LName", SqlDbType.VarChar, 20))
                dbCommand.Parameters("@LName").Value = txtLname.Text
                ' The parameter is typed DateTime but receives the raw text box string, which is
                ' converted when the command executes; text that cannot be read as a date throws
                ' and ends up in lblError.
                dbCommand.Parameters.Add(New SqlParameter("@DOB", SqlDbType.DateTime, 12))
                dbCommand.Parameters("@DOB").Value = txtDOB.Text
                dbCommand.Parameters.Add(New SqlParameter("@BackGround", SqlDbType.VarChar, 40))
                dbCommand.Parameters("@BackGround").Value = txtBGround.Text


                dbCommand.ExecuteNonQuery()
            End SyncLock
            ' This line is reached only after the insert succeeded, once the lock has been
            ' released.
            dbCommand.Connection.Close()
            lblError.Visible = True
            lblError.Text = "Actor added Successfully"
        Catch objException As Exception
            lblError.Visible = True
            lblError.Text = objException.Message
        End Try

    End Sub
End Class
