''' <summary>
''' Shows the Customer table in an editable, paged DataGrid and writes edits and deletions back
''' through one SqlDataAdapter. InitializeComponent runs from Page_Init. It gives the adapter
''' select, insert, update and delete commands on a connection whose string comes from the
''' Application item "strConnect". Page_Load refills DsCustomer2 on every request, so each grid
''' handler works on a fresh copy of the table. A handler changes a row, calls Update to send it to
''' the database, then rebinds the grid.
''' </summary>
Public Class Customer
    Inherits System.Web.UI.Page
    Protected WithEvents DsCustomer1 As WebApplication1.dsCustomer
    ''' <summary>
    ''' Dataset that InitializeComponent creates on each request, Page_Load fills, and every grid
    ''' handler reads and changes.
    ''' </summary>
    Protected WithEvents DsCustomer2 As WebApplication1.dsCustomer
    Protected WithEvents lblMasters As System.Web.UI.WebControls.Label
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents SqlSelectCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents HyperLink1 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents SqlInsertCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents HyperLink4 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink2 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents SqlUpdateCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents HyperLink5 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink3 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink7 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink8 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblError As System.Web.UI.WebControls.Label
    Protected WithEvents SqlDeleteCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents HyperLink9 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents Image3 As System.Web.UI.WebControls.Image

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SqlDataAdapter1 = New System.Data.SqlClient.SqlDataAdapter
        Me.SqlDeleteCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlConnection1 = New System.Data.SqlClient.SqlConnection
        Me.SqlInsertCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlSelectCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlUpdateCommand1 = New System.Data.SqlClient.SqlCommand
        Me.DsCustomer2 = New WebApplication1.dsCustomer
        CType(Me.DsCustomer2, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'SqlDataAdapter1
        '
        Me.SqlDataAdapter1.DeleteCommand = Me.SqlDeleteCommand1
        Me.SqlDataAdapter1.InsertCommand = Me.SqlInsertCommand1
        Me.SqlDataAdapter1.SelectCommand = Me.SqlSelectCommand1
        Me.SqlDataAdapter1.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Customer", New System.Data.Common.DataColumnMapping() {New System.Data.Common.DataColumnMapping("CustID", "CustID"), New System.Data.Common.DataColumnMapping("FirstName", "FirstName"), New System.Data.Common.DataColumnMapping("LastName", "LastName"), New System.Data.Common.DataColumnMapping("Address", "Address"), New System.Data.Common.DataColumnMapping("City", "City"), New System.Data.Common.DataColumnMapping("State", "State"), New System.Data.Common.DataColumnMapping("Zip", "Zip"), New System.Data.Common.DataColumnMapping("Phone", "Phone"), New System.Data.Common.DataColumnMapping("EMail", "EMail"), New System.Data.Common.DataColumnMapping("DOB", "DOB"), New System.Data.Common.DataColumnMapping("CreditCardNum", "CreditCardNum"), New System.Data.Common.DataColumnMapping("CreditCardValidUpto", "CreditCardValidUpto")})})
        Me.SqlDataAdapter1.UpdateCommand = Me.SqlUpdateCommand1
        '
        'SqlDeleteCommand1
        '
        Me.SqlDeleteCommand1.CommandText = "DELETE FROM Customer WHERE (CustID = @Original_CustID) AND (Address = @Original_" & _
        "Address OR @Original_Address IS NULL AND Address IS NULL) AND (City = @Original_" & _
        "City OR @Original_City IS NULL AND City IS NULL) AND (CreditCardNum = @Original_" & _
        "CreditCardNum) AND (CreditCardValidUpto = @Original_CreditCardValidUpto) AND (DO" & _
        "B = @Original_DOB OR @Original_DOB IS NULL AND DOB IS NULL) AND (EMail = @Origin" & _
        "al_EMail OR @Original_EMail IS NULL AND EMail IS NULL) AND (FirstName = @Origina" & _
        "l_FirstName) AND (LastName = @Original_LastName OR @Original_LastName IS NULL AN" & _
        "D LastName IS NULL) AND (Phone = @Original_Phone OR @Original_Phone IS NULL AND " & _
        "Phone IS NULL) AND (State = @Original_State OR @Original_State IS NULL AND State" & _
        " IS NULL) AND (Zip = @Original_Zip OR @Original_Zip IS NULL AND Zip IS NULL)"
        Me.SqlDeleteCommand1.Connection = Me.SqlConnection1
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_CustID", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "CustID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Address", System.Data.SqlDbType.NVarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Address", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_City", System.Data.SqlDbType.NVarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "City", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_CreditCardNum", System.Data.SqlDbType.NVarChar, 16, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "CreditCardNum", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_CreditCardValidUpto", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "CreditCardValidUpto", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DOB", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DOB", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_EMail", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "EMail", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_FirstName", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "FirstName", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_LastName", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "LastName", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Phone", System.Data.SqlDbType.NVarChar, 10, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Phone", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_State", System.Data.SqlDbType.NVarChar, 15, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "State", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Zip", System.Data.SqlDbType.NVarChar, 7, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Zip", System.Data.DataRowVersion.Original, Nothing))
        '
        'SqlConnection1
        '
        Me.SqlConnection1.ConnectionString = CStr(Application("strConnect"))
        '
        'SqlInsertCommand1
        '
        Me.SqlInsertCommand1.CommandText = "INSERT INTO Customer(CustID, FirstName, LastName, Address, City, State, Zip, Phon" & _
        "e, EMail, DOB, CreditCardNum, CreditCardValidUpto) VALUES (@CustID, @FirstName, " & _
        "@LastName, @Address, @City, @State, @Zip, @Phone, @EMail, @DOB, @CreditCardNum, " & _
        "@CreditCardValidUpto); SELECT CustID, FirstName, LastName, Address, City, State," & _
        " Zip, Phone, EMail, DOB, CreditCardNum, CreditCardValidUpto FROM Customer WHERE " & _
        "(CustID = @CustID)"
        Me.SqlInsertCommand1.Connection = Me.SqlConnection1
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@CustID", System.Data.SqlDbType.NVarChar, 50, "CustID"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@FirstName", System.Data.SqlDbType.NVarChar, 50, "FirstName"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@LastName", System.Data.SqlDbType.NVarChar, 50, "LastName"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Address", System.Data.SqlDbType.NVarChar, 25, "Address"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@City", System.Data.SqlDbType.NVarChar, 25, "City"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@State", System.Data.SqlDbType.NVarChar, 15, "State"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Zip", System.Data.SqlDbType.NVarChar, 7, "Zip"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Phone", System.Data.SqlDbType.NVarChar, 10, "Phone"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@EMail", System.Data.SqlDbType.NVarChar, 50, "EMail"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DOB", System.Data.SqlDbType.DateTime, 8, "DOB"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@CreditCardNum", System.Data.SqlDbType.NVarChar, 16, "CreditCardNum"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@CreditCardValidUpto", System.Data.SqlDbType.DateTime, 8, "CreditCardValidUpto"))
        '
        'SqlSelectCommand1
        '
        Me.SqlSelectCommand1.CommandText = "SELECT CustID, FirstName, LastName, Address, City, State, Zip, Phone, EMail, DOB" & _
        ", CreditCardNum, CreditCardValidUpto FROM Customer"
        Me.SqlSelectCommand1.Connection = Me.SqlConnection1
        '
        'SqlUpdateCommand1
        '
        Me.SqlUpdateCommand1.CommandText = "UPDATE Customer SET CustID = @CustID, FirstName = @FirstName, LastName = @LastNam" & _
        "e, Address = @Address, City = @City, State = @State, Zip = @Zip, Phone = @Phone," & _
        " EMail = @EMail, DOB = @DOB, CreditCardNum = @CreditCardNum, CreditCardValidUpto" & _
        " = @CreditCardValidUpto WHERE (CustID = @Original_CustID) AND (Address = @Origin" & _
        "al_Address OR @Original_Address IS NULL AND Address IS NULL) AND (City = @Origin" & _
        "al_City OR @Original_City IS NULL AND City IS NULL) AND (CreditCardNum = @Origin" & _
        "al_CreditCardNum) AND (CreditCardValidUpto = @Original_CreditCardValidUpto) AND " & _
        "(DOB = @Original_DOB OR @Original_DOB IS NULL AND DOB IS NULL) AND (EMail = @Ori" & _
        "ginal_EMail OR @Original_EMail IS NULL AND EMail IS NULL) AND (FirstName = @Orig" & _
        "inal_FirstName) AND (LastName = @Original_LastName OR @Original_LastName IS NULL" & _
        " AND LastName IS NULL) AND (Phone = @Original_Phone OR @Original_Phone IS NULL A" & _
        "ND Phone IS NULL) AND (State = @Original_State OR @Original_State IS NULL AND St" & _
        "ate IS NULL) AND (Zip = @Original_Zip OR @Original_Zip IS NULL AND Zip IS NULL);" & _
        " SELECT CustID, FirstName, LastName, Address, City, State, Zip, Phone, EMail, DO" & _
        "B, CreditCardNum, CreditCardValidUpto FROM Customer WHERE (CustID = @CustID)"
        Me.SqlUpdateCommand1.Connection = Me.SqlConnection1
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@CustID", System.Data.SqlDbType.NVarChar, 50, "CustID"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@FirstName", System.Data.SqlDbType.NVarChar, 50, "FirstName"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@LastName", System.Data.SqlDbType.NVarChar, 50, "LastName"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Address", System.Data.SqlDbType.NVarChar, 25, "Address"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@City", System.Data.SqlDbType.NVarChar, 25, "City"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@State", System.Data.SqlDbType.NVarChar, 15, "State"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Zip", System.Data.SqlDbType.NVarChar, 7, "Zip"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Phone", System.Data.SqlDbType.NVarChar, 10, "Phone"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@EMail", System.Data.SqlDbType.NVarChar, 50, "EMail"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DOB", System.Data.SqlDbType.DateTime, 8, "DOB"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@CreditCardNum", System.Data.SqlDbType.NVarChar, 16, "CreditCardNum"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@CreditCardValidUpto", System.Data.SqlDbType.DateTime, 8, "CreditCardValidUpto"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_CustID", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "CustID", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Address", System.Data.SqlDbType.NVarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Address", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_City", System.Data.SqlDbType.NVarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "City", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_CreditCardNum", System.Data.SqlDbType.NVarChar, 16, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "CreditCardNum", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_CreditCardValidUpto", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "CreditCardValidUpto", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_DOB", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DOB", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_EMail", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "EMail", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_FirstName", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "FirstName", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_LastName", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "LastName", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Phone", System.Data.SqlDbType.NVarChar, 10, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Phone", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_State", System.Data.SqlDbType.NVarChar, 15, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "State", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Zip", System.Data.SqlDbType.NVarChar, 7, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Zip", System.Data.DataRowVersion.Original, Nothing))
        '
        'DsCustomer2
        '
        Me.DsCustomer2.DataSetName = "dsCustomer"
        Me.DsCustomer2.Locale = New System.Globalization.CultureInfo("en-US")
        Me.DsCustomer2.Namespace = "http://www.tempuri.org/dsCustomer.xsd"
        CType(Me.DsCustomer2, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents SqlDataAdapter1 As System.Data.SqlClient.SqlDataAdapter
    Protected WithEvents SqlConnection1 As System.Data.SqlClient.SqlConnection

#End Region

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fill runs on postbacks too, because the dataset is rebuilt empty in Page_Init on every
    ''' request; without it, FindByCustID in the handlers would find nothing.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'this is done to populate the dataset
        SqlDataAdapter1.Fill(DsCustomer2)
        ' Skipping DataBind on postbacks lets the grid rebuild its items from view state. That way
        ' the clicked item and its edit textboxes still hold the posted values when the event
        ' handlers run.
        If Not (IsPostBack) Then
            DataGrid1.DataBind()
        End If

    End Sub

    ''' <summary>
    ''' DataKeys is indexed by the item's position on the current page, so the key stays right after
    ''' paging. Update then runs SqlDeleteCommand1, whose WHERE clause matches every original column
    ''' value of the row as filled in this request.
    ''' </summary>
    Private Sub DataGrid1_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.DeleteCommand
        Dim strCustomerID As String
        Dim row As dsCustomer.CustomerRow
        'Finding the row that has to be deleted

        'Getting the key of the item that was clicked
        strCustomerID = DataGrid1.DataKeys(e.Item.ItemIndex).ToString()
        'Deleting
        row = DsCustomer2.Customer.FindByCustID(strCustomerID)
        ' If no row has that key, FindByCustID returns Nothing and this call throws.
        row.Delete()

        'Updating, we are trying to save the changes. Changes have been promulgated to the dataset, we just 
        'send dataset back to dataadapter to have it change it in the database.
        SqlDataAdapter1.Update(Me.DsCustomer2, "Customer")
        'update origin, update to which part of dataset. Dataset is a buffer. 
        'Dataset could contain more than one table, so the table name is given.

        'Now that we have deleted from database, need to rebind to data to reflect changes. 
        DataGrid1.DataBind()

    End Sub

    ''' <summary>
    ''' Only the grid's edit state changes; the dataset is untouched, so rebinding drops whatever
    ''' was typed into the textboxes.
    ''' </summary>
    Private Sub DataGrid1_CancelCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.CancelCommand

        'Must bind data again, then return to page.
        'This will effectively turn off editing if it were switched on previously.
        DataGrid1.EditItemIndex = -1
        'End Edit Item is finishing and exit edit item, not continue to edit it
        DataGrid1.DataBind()

    End Sub

    Private Sub DataGrid1_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.EditCommand

        'Switches the clicked item into edit mode
        DataGrid1.EditItemIndex = e.Item.ItemIndex
        ' Rebinding renders the chosen item's bound cells as TextBoxes, which
        ' DataGrid1_UpdateCommand later reads by cell position.
        DataGrid1.DataBind()

        'means populate to grid and keep them in edit mode (you are still in edit mode).
        'Then go visually to grid. 


    End Sub

    ''' <summary>
    ''' A pager click only changes which slice of the rebound data the grid shows.
    ''' </summary>
    Private Sub DataGrid1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        'This code is necessary to use the feature "Multiple pages" in the Datagrid property.

        'Current page takes whatever pageindex you clicked, and returning it into current page index property.
        DataGrid1.CurrentPageIndex = e.NewPageIndex

        'Need to rebind data to show the new page. 
        'Pageindex is changing which batch is represented. 
        DataGrid1.DataBind()
    End Sub

    Private Sub DataGrid1_UpdateCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.UpdateCommand

        ' This code below will grab the key of what row we are on 
        Dim strCustomerID As String
        ' The key comes from DataKeys, not from a textbox, so the row located is the one
        ' originally bound even if a key cell was edited.
        strCustomerID = DataGrid1.DataKeys(e.Item.ItemIndex).ToString()
        Dim row As dsCustomer.CustomerRow
        Dim LastName As String
        Dim FirstName As String
        Dim Address As String
        Dim City As String
        Dim State As String
        Dim Zip As String
        Dim Phone As String
        Dim Email As String
        Dim Dob As String
        Dim CreditCardNum As String
        Dim CreditCardValidUpto As String
        Dim tb As System.Web.UI.WebControls.TextBox

        'e.Item is the grid item that was clicked on; each cell holds the textbox for one field.
        'Take the 0th control of the cell, which is the textbox, and read its text.

        'Constantly repeat over and over getting a reference to the textbox.


        tb = CType(e.Item.Cells(3).Controls(0), System.Web.UI.WebControls.TextBox)
        ' Cells 3 to 13 must follow the grid's column order exactly. If a cell's first control is
        ' not a TextBox, CType throws; reordered columns would put values into the wrong fields.
        FirstName = tb.Text

        tb = CType(e.Item.Cells(4).Controls(0), System.Web.UI.WebControls.TextBox)
        LastName = tb.Text

        tb = CType(e.Item.Cells(5).Controls(0), System.Web.UI.WebControls.TextBox)
        Address = tb.Text

        tb = CType(e.Item.Cells(6).Controls(0), System.Web.UI.WebControls.TextBox)
        City = tb.Text

        tb = CType(e.Item.Cells(7).Controls(0), System.Web.UI.WebControls.TextBox)
        State = tb.Text

        tb = CType(e.Item.Cells(8).Controls(0), System.Web.UI.WebControls.TextBox)
        Zip = tb.Text

        tb = CType(e.Item.Cells(9).Controls(0), System.Web.UI.WebControls.TextBox)
        Phone = tb.Text

        tb = CType(e.Item.Cells(10).Controls(0), System.Web.UI.WebControls.TextBox)
        Email = tb.Text

        tb = CType(e.Item.Cells(11).Controls(0), System.Web.UI.WebControls.TextBox)
        Dob = tb.Text

        tb = CType(e.Item.Cells(12).Controls(0), System.Web.UI.WebControls.TextBox)
        CreditCardNum = tb.Text

        tb = CType(e.Item.Cells(13).Controls(0), System.Web.UI.WebControls.TextBox)
        CreditCardValidUpto = tb.Text


        ' This is where we go back and update the database.
        'take dataset find entire row of entire dataset where customer ID = Customer ID key (strCustomerID)
        row = DsCustomer2.Customer.FindByCustID(strCustomerID)
        ' Using that row, the fields are set from the textboxes; 
        'the customer ID will not change.
        row.CustID = strCustomerID
        row.FirstName = FirstName
        row.LastName = LastName
        row.Address = Address
        row.City = City
        row.State = State
        row.Zip = Zip
        row.Phone = Phone
        row.EMail = Email
        ' An empty box leaves the date of birth unknown, as the column allows.
        If Dob = "" Then
            ' The typed DOB property cannot take a null, so DBNull is set through the column name
            ' instead.
            row("DOB") = DBNull.Value
        Else
            ' The text is parsed with the current culture; text that does not parse as a date
            ' throws here, before anything reaches the database.
            row.DOB = CType(Dob, Date)
        End If
        row.CreditCardNum = CreditCardNum
        ' There is no empty-text branch here, unlike DOB, so a blank box throws when the text is
        ' converted to a date.
        row.CreditCardValidUpto = CType(CreditCardValidUpto, Date)


        ' Sending dataset to database.
        SqlDataAdapter1.Update(Me.DsCustomer2)

        'Ending edit item index
        DataGrid1.EditItemIndex = -1


        ' Databinding again so that it refreshes the screen.
        DataGrid1.DataBind()

    End Sub

End Class
