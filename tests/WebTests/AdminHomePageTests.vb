''' <summary>
''' Checks that the admin home page links to each of the ten staff pages, by an exact href attribute
''' per page name.
''' </summary>
Public Class AdminHomePageTests
    <Fact>
    Public Sub LinksLeadToEveryStaffPage()
        Dim html As String = New PageClient().Get("AdminHomePage.aspx")
        For Each page As String In New String() {"AddNewProducer.aspx", "AddNewDirector.aspx", "addNewActor.aspx", "AddNewMovies.aspx", "AddNewVideo.aspx", "Producer1.aspx", "Customer.aspx", "Movies.aspx", "Video.aspx", "ShowReports.aspx"}
            Assert.Contains("href=""" & page & """", html)
        Next
    End Sub
End Class
