''' <summary>
''' Logs a customer in by customer id: sets the session values Search.aspx reads (UserLoggedIn,
''' CustId, CCNum, ValidUpTo) and goes to Search.aspx; an unknown id only shows a message.
''' </summary>
Public Class Login
    Inherits System.Web.UI.Page
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtCustID As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnLogin As System.Web.UI.WebControls.Button
    Protected WithEvents lblError As System.Web.UI.WebControls.Label

    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        Dim strConnect As String = Application("strConnect")
        Dim myConnect As New SqlClient.SqlConnection(strConnect)
        Dim cmd As New SqlClient.SqlCommand("Select CustID, CreditCardNum, CreditCardValidUpto from Customer where CustId=@CustId", myConnect)
        cmd.Parameters.AddWithValue("@CustId", txtCustID.Text)
        myConnect.Open()
        Dim DR As SqlClient.SqlDataReader = cmd.ExecuteReader()
        If DR.Read() Then
            Session("UserLoggedIn") = "Yes"
            Session("CustId") = DR.GetString(0)
            Session("CCNum") = DR.GetString(1)
            Session("ValidUpTo") = CStr(DR.GetDateTime(2))
            myConnect.Close()
            Response.Redirect("Search.aspx")
        End If
        myConnect.Close()
        lblError.Text = "This Customer Id Does not Exist"
    End Sub
End Class
