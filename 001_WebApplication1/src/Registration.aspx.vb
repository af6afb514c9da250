Imports System.Data.SqlClient

Public Class Registration
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' One lock object is shared by every instance of this page in the application, so the SyncLock
    ''' in CmdCustDetails_Click makes all concurrent registrations take turns, not just repeated
    ''' clicks on one page instance.
    ''' </summary>
    Private Shared ReadOnly NextIdLock As New Object

    ''' <summary>
    ''' These controls are declared WithEvents so that Handles clauses can attach to their events;
    ''' ASP.NET binds each field to the markup control with the same ID.
    ''' </summary>
    Protected WithEvents txtAdd As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPhone As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtCity As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEMail As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtZip As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCCNo As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents txtState As System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator4 As System.Web.UI.WebControls.RequiredFieldValidator

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        SqlDataAdapter1 = New System.Data.SqlClient.SqlDataAdapter()
        SqlDeleteCommand1 = New System.Data.SqlClient.SqlCommand()
        SqlConnection1 = New System.Data.SqlClient.SqlConnection()
        SqlInsertCommand1 = New System.Data.SqlClient.SqlCommand()
        SqlSelectCommand1 = New System.Data.SqlClient.SqlCommand()
        SqlUpdateCommand1 = New System.Data.SqlClient.SqlCommand()
        '
        'SqlDataAdapter1
        '
        SqlDataAdapter1.DeleteCommand = SqlDeleteCommand1
        SqlDataAdapter1.InsertCommand = SqlInsertCommand1
        SqlDataAdapter1.SelectCommand = SqlSelectCommand1
        SqlDataAdapter1.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Customer", New System.Data.Common.DataColumnMapping() {New System.Data.Common.DataColumnMapping("CustID", "CustID"), New System.Data.Common.DataColumnMapping("FirstName", "FirstName"), New System.Data.Common.DataColumnMapping("LastName", "LastName"), New System.Data.Common.DataColumnMapping("Address", "Address"), New System.Data.Common.DataColumnMapping("City", "City"), New System.Data.Common.DataColumnMapping("State", "State"), New System.Data.Common.DataColumnMapping("Zip", "Zip"), New System.Data.Common.DataColumnMapping("Phone", "Phone"), New System.Data.Common.DataColumnMapping("EMail", "EMail"), New System.Data.Common.DataColumnMapping("DOB", "DOB"), New System.Data.Common.DataColumnMapping("CreditCardNum", "CreditCardNum"), New System.Data.Common.DataColumnMapping("CreditCardValidUpto", "CreditCardValidUpto")})})
        SqlDataAdapter1.UpdateCommand = SqlUpdateCommand1
        '
        'SqlDeleteCommand1
        '
        SqlDeleteCommand1.CommandText = "[delCust]"
        SqlDeleteCommand1.CommandType = System.Data.CommandType.StoredProcedure
        SqlDeleteCommand1.Connection = SqlConnection1
        SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@RETURN_VALUE", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.ReturnValue, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Current, Nothing))
        SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_CustID", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "CustID", System.Data.DataRowVersion.Original, Nothing))
        SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Address", System.Data.SqlDbType.VarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Address", System.Data.DataRowVersion.Original, Nothing))
        SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_City", System.Data.SqlDbType.VarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "City", System.Data.DataRowVersion.Original, Nothing))
        SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_CreditCardNum", System.Data.SqlDbType.VarChar, 16, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "CreditCardNum", System.Data.DataRowVersion.Original, Nothing))
        SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_CreditCardValidUpto", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "CreditCardValidUpto", System.Data.DataRowVersion.Original, Nothing))
        SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DOB", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DOB", System.Data.DataRowVersion.Original, Nothing))
        SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_EMail", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "EMail", System.Data.DataRowVersion.Original, Nothing))
        SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_FirstName", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "FirstName", System.Data.DataRowVersion.Original, Nothing))
        SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_LastName", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "LastName", System.Data.DataRowVersion.Original, Nothing))
        SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Phone", System.Data.SqlDbType.VarChar, 10, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Phone", System.Data.DataRowVersion.Original, Nothing))
        SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_State", System.Data.SqlDbType.VarChar, 15, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "State", System.Data.DataRowVersion.Original, Nothing))
        SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Zip", System.Data.SqlDbType.VarChar, 7, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Zip", System.Data.DataRowVersion.Original, Nothing))
        '
        'SqlInsertCommand1
        '
        SqlInsertCommand1.CommandText = "[InsCustomer]"
        SqlInsertCommand1.CommandType = System.Data.CommandType.StoredProcedure
        SqlInsertCommand1.Connection = SqlConnection1
        SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@RETURN_VALUE", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.ReturnValue, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Current, Nothing))
        SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@CustID", System.Data.SqlDbType.VarChar, 50, "CustID"))
        SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@FirstName", System.Data.SqlDbType.VarChar, 50, "FirstName"))
        SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@LastName", System.Data.SqlDbType.VarChar, 50, "LastName"))
        SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Address", System.Data.SqlDbType.VarChar, 25, "Address"))
        SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@City", System.Data.SqlDbType.VarChar, 25, "City"))
        SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@State", System.Data.SqlDbType.VarChar, 15, "State"))
        SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Zip", System.Data.SqlDbType.VarChar, 7, "Zip"))
        SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Phone", System.Data.SqlDbType.VarChar, 10, "Phone"))
        SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@EMail", System.Data.SqlDbType.VarChar, 50, "EMail"))
        SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DOB", System.Data.SqlDbType.DateTime, 8, "DOB"))
        SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@CreditCardNum", System.Data.SqlDbType.VarChar, 16, "CreditCardNum"))
        SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@CreditCardValidUpto", System.Data.SqlDbType.DateTime, 8, "CreditCardValidUpto"))
        '
        'SqlSelectCommand1
        '
        SqlSelectCommand1.CommandText = "[SelCustomer]"
        SqlSelectCommand1.CommandType = System.Data.CommandType.StoredProcedure
        SqlSelectCommand1.Connection = SqlConnection1
        SqlSelectCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@RETURN_VALUE", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.ReturnValue, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Current, Nothing))
        '
        'SqlUpdateCommand1
        '
        SqlUpdateCommand1.CommandText = "[UpCust]"
        SqlUpdateCommand1.CommandType = System.Data.CommandType.StoredProcedure
        SqlUpdateCommand1.Connection = SqlConnection1
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@RETURN_VALUE", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.ReturnValue, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Current, Nothing))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@CustID", System.Data.SqlDbType.VarChar, 50, "CustID"))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@FirstName", System.Data.SqlDbType.VarChar, 50, "FirstName"))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@LastName", System.Data.SqlDbType.VarChar, 50, "LastName"))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Address", System.Data.SqlDbType.VarChar, 25, "Address"))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@City", System.Data.SqlDbType.VarChar, 25, "City"))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@State", System.Data.SqlDbType.VarChar, 15, "State"))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Zip", System.Data.SqlDbType.VarChar, 7, "Zip"))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Phone", System.Data.SqlDbType.VarChar, 10, "Phone"))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@EMail", System.Data.SqlDbType.VarChar, 50, "EMail"))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DOB", System.Data.SqlDbType.DateTime, 8, "DOB"))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@CreditCardNum", System.Data.SqlDbType.VarChar, 16, "CreditCardNum"))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@CreditCardValidUpto", System.Data.SqlDbType.DateTime, 8, "CreditCardValidUpto"))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_CustID", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "CustID", System.Data.DataRowVersion.Original, Nothing))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Address", System.Data.SqlDbType.VarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Address", System.Data.DataRowVersion.Original, Nothing))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_City", System.Data.SqlDbType.VarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "City", System.Data.DataRowVersion.Original, Nothing))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_CreditCardNum", System.Data.SqlDbType.VarChar, 16, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "CreditCardNum", System.Data.DataRowVersion.Original, Nothing))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_CreditCardValidUpto", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "CreditCardValidUpto", System.Data.DataRowVersion.Original, Nothing))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DOB", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DOB", System.Data.DataRowVersion.Original, Nothing))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_EMail", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "EMail", System.Data.DataRowVersion.Original, Nothing))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_FirstName", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "FirstName", System.Data.DataRowVersion.Original, Nothing))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_LastName", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "LastName", System.Data.DataRowVersion.Original, Nothing))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Phone", System.Data.SqlDbType.VarChar, 10, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Phone", System.Data.DataRowVersion.Original, Nothing))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_State", System.Data.SqlDbType.VarChar, 15, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "State", System.Data.DataRowVersion.Original, Nothing))
        SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Zip", System.Data.SqlDbType.VarChar, 7, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Zip", System.Data.DataRowVersion.Original, Nothing))

    End Sub

#End Region

    ''' <summary>
    ''' This sets up SqlDataAdapter1 and its stored-procedure commands. CmdCustDetails_Click builds
    ''' its own commands and does not use them.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Protected WithEvents RegularExpressionValidator1 As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents txtExpDate As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Its comparison value is replaced with today's date in Page_Load on each request, so the date
    ''' it checks against moves forward daily.
    ''' </summary>
    Protected WithEvents CompareValidator2 As System.Web.UI.WebControls.CompareValidator
    Protected WithEvents Image2 As System.Web.UI.WebControls.Image
    Protected WithEvents RequiredFieldValidator5 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents LblAddress As System.Web.UI.WebControls.Label
    Protected WithEvents LblCity As System.Web.UI.WebControls.Label
    Protected WithEvents LblState As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents LblZip As System.Web.UI.WebControls.Label
    Protected WithEvents LblPhone As System.Web.UI.WebControls.Label
    Protected WithEvents LblEmail As System.Web.UI.WebControls.Label
    Protected WithEvents LblLName As System.Web.UI.WebControls.Label
    Protected WithEvents LblCCNum As System.Web.UI.WebControls.Label
    Protected WithEvents LblCCExp As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' SqlSelectCommand1 through SqlConnection1 are created and wired together in
    ''' InitializeComponent on every Init; the adapter maps the result table "Table" to "Customer"
    ''' with same-named columns.
    ''' </summary>
    Protected WithEvents SqlSelectCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents LblFName As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Clicking this button runs CmdCustDetails_Click through its Handles clause, which is what
    ''' creates the customer.
    ''' </summary>
    Protected WithEvents CmdCustDetails As System.Web.UI.WebControls.Button
    Protected WithEvents SqlInsertCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents LblDOB As System.Web.UI.WebControls.Label
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents SqlUpdateCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents SqlDeleteCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents SqlDataAdapter1 As System.Data.SqlClient.SqlDataAdapter
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents SqlConnection1 As System.Data.SqlClient.SqlConnection
    Protected WithEvents Image3 As System.Web.UI.WebControls.Image
    ''' <summary>
    ''' This label carries both the success message with the new ID and, when an insert fails, the
    ''' failure text it already holds from the page.
    ''' </summary>
    Protected WithEvents lblError As System.Web.UI.WebControls.Label
    Protected WithEvents CompareValidator1 As System.Web.UI.WebControls.CompareValidator
    Protected WithEvents HyperLink3 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink2 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink1 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents RequiredFieldValidator3 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents txtFname As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDOB As System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator2 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents txtLName As System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator

    ''' <summary>
    ''' Runs on every request, postbacks included, before the click handler, so the validator always
    ''' compares against the current date.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The comparison date is reset to today on every request. CStr formats it in the server's
        ' current culture.
        CompareValidator2.ValueToCompare = CStr(Today())
    End Sub

    ''' <summary>
    ''' Gives the customer the next sequential ID, inserts the entered details as one Customer row
    ''' and reports the new ID in lblError.
    ''' </summary>
    Private Sub CmdCustDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCustDetails.Click

        ' CustID receives its value inside the reader loop; after padding it holds a string like
        ' "C0043".
        Dim CustID As String
        Dim objSqlConnection As SqlConnection
        Dim objCmd As SqlCommand
        Dim insertCmd As SqlCommand
        Dim insertQuery As String
        ' The connection string is read from Application state under the key "strConnect", and
        ' every click builds a new connection from it.
        Dim strConnection As String = CStr(Application("strConnect"))
        ' The connection is created before Try so the Catch block can reach it. Calling Close on a
        ' SqlConnection that is already closed does nothing, so the Catch may close it whatever
        ' step failed.
        objSqlConnection = New SqlConnection(strConnection)
        Try
            ' Hides any message left from an earlier postback.
            lblError.Visible = False
            ' One request at a time reads the highest number and inserts the next one, so requests at
            ' the same moment get different IDs.
            SyncLock NextIdLock
                ' This open covers only the ID query. The same connection object is closed once
                ' the ID is built and opened again for the insert, with the lock held throughout.
                objSqlConnection.Open()
                ' Digits two to five of each CustID are read as a number, and the highest is taken
                ' plus one. An empty table gives 0 + 1 = 1, and a highest ID of "C0042" gives 43.
                objCmd = New SqlCommand("Select IsNull(Max(convert(int,substring(CustID,2,4))),0)+1 as CustId from Customer", objSqlConnection)
                ' SingleRow tells the provider that only one row is expected; Read must still be
                ' called before the column can be accessed.
                Dim myReader As SqlDataReader = objCmd.ExecuteReader(CommandBehavior.SingleRow)
                ' The aggregate always returns exactly one row, so this loop runs once.
                While myReader.Read()
                    ' The query adds 1 to an int, so the column is an int and GetInt32 matches it.
                    ' ToString gives plain digits with no padding, for example 43 becomes "43".
                    CustID = myReader.GetInt32(0).ToString()
                End While
                ' The number is kept in temp so that CustID can be rebuilt with the "C" prefix.
                Dim temp As String = CustID
                CustID = "C"
                ' Zero-pad to four digits: 7 becomes "C0007", 43 becomes "C0043" and 1234 becomes
                ' "C1234". Numbers of five or more digits are appended unpadded.
                If temp.Length() = 1 Then
                    CustID = CustID & "000"
                ElseIf temp.Length() = 2 Then
                    CustID = CustID & "00"
                ElseIf temp.Length() = 3 Then
                    CustID = CustID & "0"
                End If
                CustID = CustID & temp
                ' Closing the connection also ends the open reader, which is not closed separately.
                ' The connection has to be free of the reader before it can run another command.
                objSqlConnection.Close()
                ' The VALUES list has no column names, so it must match the Customer table's column
                ' order exactly, with LastName before FirstName.
                insertQuery = "insert into Customer values (@CustId, @LastName,@FirstName,@Address,@City,@State,@Zip,@Phone,@Email,@DOB,@CreditCardNum,@CreditCardValidUpto);"
                ' This second open still runs inside the lock, so no other request can read the
                ' maximum until this row is inserted.
                objSqlConnection.Open()
                insertCmd = New SqlCommand(insertQuery, objSqlConnection)

                ' Parameters are matched to the SQL text by name, not by position, so the order of
                ' these Add calls and of the value assignments below does not have to follow the
                ' VALUES list.
                insertCmd.Parameters.Add(New SqlParameter("@CustId", SqlDbType.VarChar, 11))
                insertCmd.Parameters.Add(New SqlParameter("@LastName", SqlDbType.VarChar, 50))
                insertCmd.Parameters.Add(New SqlParameter("@FirstName", SqlDbType.VarChar, 50))
                insertCmd.Parameters.Add(New SqlParameter("@Address", SqlDbType.VarChar, 25))
                insertCmd.Parameters.Add(New SqlParameter("@City", SqlDbType.VarChar, 25))
                insertCmd.Parameters.Add(New SqlParameter("@State", SqlDbType.VarChar, 15))
                insertCmd.Parameters.Add(New SqlParameter("@Zip", SqlDbType.VarChar, 7))
                insertCmd.Parameters.Add(New SqlParameter("@Phone", SqlDbType.VarChar, 10))
                insertCmd.Parameters.Add(New SqlParameter("@Email", SqlDbType.VarChar, 50))
                insertCmd.Parameters.Add(New SqlParameter("@DOB", SqlDbType.DateTime, 8))
                insertCmd.Parameters.Add(New SqlParameter("@CreditCardNum", SqlDbType.VarChar, 16))
                insertCmd.Parameters.Add(New SqlParameter("@CreditCardValidUpto", SqlDbType.DateTime, 8))

                ' Strings longer than a parameter's declared size, such as a name longer than 50
                ' characters, are cut to that size when sent.
                insertCmd.Parameters.Item("@CustId").Value = CustID
                insertCmd.Parameters.Item("@FirstName").Value = txtFname.Text
                insertCmd.Parameters.Item("@LastName").Value = txtLName.Text
                insertCmd.Parameters.Item("@Address").Value = txtAdd.Text
                insertCmd.Parameters.Item("@City").Value = txtCity.Text
                insertCmd.Parameters.Item("@State").Value = txtState.Text
                insertCmd.Parameters.Item("@Zip").Value = txtZip.Text
                insertCmd.Parameters.Item("@Phone").Value = txtPhone.Text
                insertCmd.Parameters.Item("@Email").Value = txtEMail.Text
                insertCmd.Parameters.Item("@CreditCardNum").Value = txtCCNo.Text
                ' Both date fields are passed as text, so the conversion to DateTime happens when the
                ' command executes. Text that cannot be read as a date fails there and ends up in the
                ' Catch block.
                insertCmd.Parameters.Item("@DOB").Value = txtDOB.Text
                insertCmd.Parameters.Item("@CreditCardValidUpto").Value = txtExpDate.Text
                ' The insert runs before the lock is released, so the next request's MAX query
                ' already sees this ID and moves past it.
                insertCmd.ExecuteNonQuery()
            End SyncLock
            ' This close comes after the lock is released. The connection is a local variable, so
            ' no other request shares it.
            objSqlConnection.Close()

            lblError.Visible = True
            ' This is reached only when every step in the Try succeeded, so the ID shown is the
            ' one that was actually inserted.
            lblError.Text = "Customer Created Successfully. Customer Id is " + CustID

        Catch
            ' On any failure, lblError is shown with its failure text from the page, since it keeps no
            ' earlier message between requests, and no customer ID is reported.
            objSqlConnection.Close()
            ' The bare Catch catches every exception, including a failed open, a failed conversion
            ' and a failed insert, so no error reaches the page beyond this label.
            lblError.Visible = True
        End Try


    End Sub
End Class
