''' <summary>
''' The staff pages that add producers, directors, actors, movies and videos, filled in and
''' posted back over HTTP as a person does.
''' </summary>
Public Class AddPagesTests
    ''' <summary>The id a page gives next: the prefix and one more than the highest number, in four digits.</summary>
    Friend Shared Function NextId(ByVal prefix As String, ByVal column As String, ByVal table As String) As String
        ' The highest number in the id column is read from characters two to five of each id,
        ' taken as 0 when the table is empty, then raised by one and padded to four digits. For
        ' example, P0012 gives "P0013", and an empty table gives "P0001". The result only predicts
        ' the next id if it is read before the page inserts its row.
        Return prefix & (CInt(PageClient.Scalar("Select IsNull(Max(convert(int,substring(" & column & ",2,4))),0) from " & table)) + 1).ToString("0000")
    End Function

    ''' <summary>
    ''' A new client has its own cookie session. The GET has to come first so that Post has this
    ''' page's hidden fields to send back. The fields are name and value pairs.
    ''' </summary>
    Private Shared Function Submit(ByVal page As String, ByVal ParamArray fields() As String) As String
        Dim client As New PageClient()
        client.Get(page)
        Return client.Post(fields)
    End Function

    Private Shared Function Label(ByVal html As String, ByVal id As String) As String
        ' This matches only a span whose sole attribute is the id. An absent label reads as ""
        ' because an unmatched group has an empty value.
        Return System.Text.RegularExpressions.Regex.Match(html, "<span id=""" & id & """>([^<]*)</span>").Groups(1).Value
    End Function

    <Fact>
    Public Sub AddNewProducerAddsTheNextProducer()
        ' This is read before the post, so it is the id the page should give the new row.
        Dim id As String = NextId("P", "ProdID", "Producer")
        Dim html As String = Submit("AddNewProducer.aspx", "txtName", "Test Producer", "CmdAddNewProducer", "Add Producer")
        Assert.Equal("Producer Added Successfully", Label(html, "lblError"))
        ' The lookup is by the predicted id, so a row stored under any other id yields Nothing and
        ' fails.
        Assert.Equal("Test Producer", PageClient.Scalar("select Name from Producer where ProdID = @p0", id))
    End Sub

    <Fact>
    Public Sub ProducersAddedAtOnceEachGetTheirOwnCode()
        Dim count As Integer = CInt(PageClient.Scalar("select count(*) from Producer"))
        ' Eight clients give eight separate sessions.
        Dim clients As PageClient() = Enumerable.Range(0, 8).Select(Function(i) New PageClient()).ToArray()
        For Each client As PageClient In clients
            ' The GETs run one by one, so only the posts below overlap.
            client.Get("AddNewProducer.aspx")
        Next
        ' Up to eight posts are in flight at once. ToArray waits for all of them.
        Dim labels As String() = clients.AsParallel().WithDegreeOfParallelism(8).Select(Function(c) Label(c.Post("txtName", "At Once", "CmdAddNewProducer", "Add Producer"), "lblError")).ToArray()
        Assert.All(labels, Sub(text) Assert.Equal("Producer Added Successfully", text))
        ' A count that grows by exactly eight shows that each overlapping post stored a row of its
        ' own.
        Assert.Equal(count + 8, CInt(PageClient.Scalar("select count(*) from Producer")))
    End Sub

    <Fact>
    Public Sub AddNewDirectorAddsTheNextDirectorWithDateOfBirth()
        Dim id As String = NextId("D", "DirID", "Director")
        Dim html As String = Submit("AddNewDirector.aspx", "txtFName", "Test", "txtLName", "Director", "txtDOB", "1970-05-01", "txtBGround", "Shorts", "CmdAddNewDir", "Add Director")
        Assert.Equal("Director Added Successfully", Label(html, "lblError"))
        ' VB date literals are month/day/year, so #5/1/1970# is 1 May 1970, the date posted as
        ' "1970-05-01".
        Assert.Equal(#5/1/1970#, PageClient.Scalar("select DOB from Director where DirID = @p0 and LastName = 'Director'", id))
    End Sub

    <Fact>
    Public Sub AddNewActorAddsTheNextActorWithDateOfBirth()
        Dim id As String = NextId("A", "ActorID", "Actor")
        Dim html As String = Submit("addNewActor.aspx", "txtFname", "Test", "txtLname", "Actor", "txtDOB", "1985-12-24", "txtBGround", "Stage", "CmdAddNewActor", "Add Actor")
        ' This page's message has a lowercase "added", unlike the others.
        Assert.Equal("Actor added Successfully", Label(html, "lblError"))
        Assert.Equal(#12/24/1985#, PageClient.Scalar("select DOB from Actor where ActorID = @p0 and LastName = 'Actor'", id))
    End Sub

    <Fact>
    Public Sub AddNewMoviesAddsTheNextMovieWithTheChosenDirectorAndProducer()
        Dim id As String = NextId("M", "MovID", "Movie")
        Dim client As New PageClient()
        ' The GET must return the director list filled from the database. The same client is then
        ' needed so the post carries this page's view state.
        Assert.Contains("<option value=""D0002"">VictorLang</option>", client.Get("AddNewMovies.aspx"))
        ' The combo boxes are posted with option values, which are ids, not the display text.
        Dim html As String = client.Post("txtMovie", "Test Movie", "cmbDirector", "D0002", "cmbProducer", "P0003", "txtDuration", "99", "txtDesc", "x", "txtCat", "Drama", "txtRelYear", "2001", "CmdAddNewMovies", "Add Movie")
        ' This page shows nothing in Label8 when the add works, so success is checked on the
        ' stored row below.
        Assert.Equal("", Label(html, "Label8"))
        ' Joining both codes checks director and producer with one scalar: "D0002" followed by
        ' "P0003".
        Assert.Equal("D0002P0003", PageClient.Scalar("select DirID + ProdID from Movie where MovID = @p0 and MovTitle = 'Test Movie'", id))
    End Sub

    <Fact>
    Public Sub AddNewVideoAddsTheNextVideoOfTheChosenMovie()
        Dim id As String = NextId("V", "VideoID", "Video")
        Dim client As New PageClient()
        Assert.Contains("<option value=""M0002"">Dust Road</option>", client.Get("AddNewVideo.aspx"))
        Dim html As String = client.Post("cmbMovie", "M0002", "txtFormat", "Blu-ray", "txtPrice", "7.25", "CmdAddNewVideo", "Add Video")
        Assert.Equal("Video Added Successfully", Label(html, "lblError"))
        ' The price is compared as a Decimal so 7.25 matches exactly.
        Assert.Equal(7.25D, CDec(PageClient.Scalar("select Price from Video where VideoID = @p0 and MovID = 'M0002' and Format = 'Blu-ray'", id)))
    End Sub

    ''' <summary>Past 99 the number keeps its four digits: after X0099 the page adds X0100, so X0101 comes next.</summary>
    <Theory>
    <InlineData("AddNewProducer.aspx", "Producer", "ProdID", "insert into Producer values (@p0, 'x')", "txtName", "x", "CmdAddNewProducer", "Add Producer")>
    <InlineData("AddNewDirector.aspx", "Director", "DirID", "insert into Director values (@p0, 'x', 'x', '1970-01-01', 'x')", "txtDOB", "1970-05-01", "CmdAddNewDir", "Add Director")>
    <InlineData("addNewActor.aspx", "Actor", "ActorID", "insert into Actor values (@p0, 'x', 'x', '1970-01-01', 'x')", "txtDOB", "1985-12-24", "CmdAddNewActor", "Add Actor")>
    <InlineData("AddNewMovies.aspx", "Movie", "MovID", "insert into Movie values (@p0, 'x', 'D0001', 'P0001', 90, 'x', 'Drama', 2020)", "txtDuration", "99", "txtRelYear", "2001", "CmdAddNewMovies", "Add Movie")>
    <InlineData("AddNewVideo.aspx", "Video", "VideoID", "insert into Video values (@p0, 'M0001', 'DVD', 1.50)", "txtFormat", "DVD", "txtPrice", "7.25", "CmdAddNewVideo", "Add Video")>
    Public Sub PastNinetyNineTheNextIdKeepsFourDigits(ByVal page As String, ByVal table As String, ByVal column As String, ByVal insert As String, ByVal ParamArray fields() As String)
        ' The prefix is the column's first letter: ProdID gives P, DirID gives D, ActorID gives A,
        ' MovID gives M and VideoID gives V.
        Dim prefix As String = column.Substring(0, 1)
        ' The row numbered 99 becomes the highest, so the page adds X0100 and NextId then returns
        ' X0101. Scalar returns Nothing for an insert.
        PageClient.Scalar(insert, prefix & "0099")
        ' Only the fields each page needs to get past its checks are given. The rest go back as
        ' blank or from view state.
        Submit(page, fields)
        Assert.Equal(prefix & "0101", NextId(prefix, column, table))
    End Sub

    <Theory>
    <InlineData("AddNewDirector.aspx", "Director", "txtDOB", "CmdAddNewDir", "Add Director")>
    <InlineData("addNewActor.aspx", "Actor", "txtDOB", "CmdAddNewActor", "Add Actor")>
    <InlineData("AddNewVideo.aspx", "Video", "txtPrice", "CmdAddNewVideo", "Add Video")>
    Public Sub AWrongDateOrPriceEndsInTheErrorLabelAndAddsNothing(ByVal page As String, ByVal table As String, ByVal field As String, ByVal button As String, ByVal text As String)
        ' The count is kept as the Object the query returns, so both counts are compared with the
        ' same type.
        Dim count As Object = PageClient.Scalar("select count(*) from " & table)
        ' "31st of never" parses neither as a date nor as a price.
        Dim html As String = Submit(page, field, "31st of never", button, text)
        ' The first letter is left off so the check matches whether the message writes
        ' "Successfully" or "successfully".
        Assert.DoesNotContain("uccessfully", html)
        Assert.NotEqual("", Label(html, "lblError"))
        Assert.Equal(count, PageClient.Scalar("select count(*) from " & table))
    End Sub
End Class
