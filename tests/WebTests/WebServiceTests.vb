''' <summary>
''' The web service MyMoviesAccDet.asmx called through its proxy class, plainly and with Begin/End.
''' </summary>
Public Class WebServiceTests
    <Fact>
    Public Sub GetMyAccountAndDetailsReturnTheOrdersAndAnOrdersLines()
        Dim service As New WebApplication1.localhost.MyMoviesAccDet()
        ' The expected count is queried straight from the Orders table, so the test follows
        ' whatever orders customer C0002 has.
        Dim orders As Integer = CInt(PageClient.Scalar("select count(*) from Orders where CustID = 'C0002'"))
        Assert.Equal(orders, service.GetMyAccount("C0002").Tables(0).Rows.Count)
        ' Begin takes no callback or state, and End waits for the reply, which must match the
        ' plain call.
        Assert.Equal(orders, service.EndGetMyAccount(service.BeginGetMyAccount("C0002", Nothing, Nothing)).Tables(0).Rows.Count)
        Assert.Equal("V0004", service.GetMyAccountDetails("O0008").Tables(0).Rows(0)("VideoID"))
        ' Only the first detail row of order O0008 is checked.
        Assert.Equal(3, service.EndGetMyAccountDetails(service.BeginGetMyAccountDetails("O0008", Nothing, Nothing)).Tables(0).Rows(0)("Qty"))
    End Sub
End Class
