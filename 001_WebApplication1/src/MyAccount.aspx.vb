Public Class MyAccount
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents HyperLink1 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents txtCustID As System.Web.UI.WebControls.TextBox
    Protected WithEvents Image3 As System.Web.UI.WebControls.Image
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents btnGetData As System.Web.UI.WebControls.Button
    Protected WithEvents CustomValidator1 As System.Web.UI.WebControls.CustomValidator
    Protected WithEvents dgAccountDetails As System.Web.UI.WebControls.DataGrid

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.
    'Do not modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub btnGetData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetData.Click
        Dim objAcc As New localhost.MyMoviesAccDet()
        Try
            Dim ds As DataSet
            ds = objAcc.GetMyAccount(txtCustID.Text)
            dgAccountDetails.DataSource = ds
            dgAccountDetails.DataBind()
        Catch
        End Try

    End Sub

    Private Sub dgAccountDetails_ItemCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgAccountDetails.ItemCommand
        'Get selected item
        '----------------------------------------------------------------------------
        'Description: This procedure is called when the Order ID value is clicked
        'Inputs:      Row Value of OrderID
        'Return:      DataGrid of Order item details based on order id selected.
        '----------------------------------------------------------------------------
        Dim order As String
        'declare a string 'order' to hold the selected value
        order = dgAccountDetails.DataKeys(e.Item.ItemIndex).ToString()
        'cast a string variable containing value of the selected item
        'based on item index
        Dim objAccDet As New localhost.MyMoviesAccDet()
        Dim ds1 As DataSet
        ds1 = objAccDet.GetMyAccountDetails(order)
        'declare a new object of MyMoviesAccDet class and a dataset to hold
        'a record set returned from DB. A Function GetMyAccountDetails
        'is called with param order

        DataGrid1.DataSource = ds1
        'set the datagrid datasource equal to the dataset containing
        'returned record set
        DataGrid1.DataBind()
        'bind the datagrid to the datasource
    End Sub

    Private Sub CustomValidator1_ServerValidate(ByVal source As System.Object, ByVal args As System.Web.UI.WebControls.ServerValidateEventArgs) Handles CustomValidator1.ServerValidate
        Dim ds As New DataSet()
        Dim strConnect As String = Application("strConnect")
        Dim strSelect As String = "Select * from Customer where CustId=@CustId"
        Dim myConnect As New SqlClient.SqlConnection(strConnect)
        Dim da As New SqlClient.SqlDataAdapter(strSelect, myConnect)
        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@CustId", args.Value))
        da.Fill(ds, "Customer")
        If ds.Tables("Customer").DefaultView.Count = 0 Then
            CustomValidator1.ErrorMessage = "This Customer Id Does not Exist"
            args.IsValid = False

        Else
            args.IsValid = True
        End If

    End Sub
End Class
