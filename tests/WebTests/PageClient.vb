''' <summary>
''' Uses the site as a browser does: keeps the session cookie, and posts a page back with the
''' hidden fields (view state, event validation) of the last page it was given.
''' </summary>
Public Class PageClient
    Public Const Site As String = "http://localhost/webapplication1/"
    Public Const ConnectionString As String = "data source=localhost;initial catalog=Movies;user id=sa"

    Private ReadOnly cookies As New System.Net.CookieContainer
    Private url As String
    Public Html As String

    Public Function [Get](ByVal page As String) As String
        url = Site & page
        Return Send(Nothing)
    End Function

    ''' <summary>
    ''' Posts the current page back: its hidden fields, then the given fields. A button is given
    ''' as its name and text; a link button or grid command as __EVENTTARGET and __EVENTARGUMENT.
    ''' </summary>
    Public Function Post(ByVal ParamArray fields() As String) As String
        Dim values As New Dictionary(Of String, String)
        For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(Html, "<input type=""hidden"" name=""([^""]*)"" id=""[^""]*"" value=""([^""]*)""")
            values(m.Groups(1).Value) = System.Web.HttpUtility.HtmlDecode(m.Groups(2).Value)
        Next
        For i As Integer = 0 To fields.Length - 1 Step 2
            values(fields(i)) = fields(i + 1)
        Next
        Dim body As New System.Text.StringBuilder
        For Each pair As KeyValuePair(Of String, String) In values
            body.Append(System.Web.HttpUtility.UrlEncode(pair.Key)).Append("=").Append(System.Web.HttpUtility.UrlEncode(pair.Value)).Append("&")
        Next
        Return Send(body.ToString())
    End Function

    Private Function Send(ByVal body As String) As String
        Dim request As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(url), System.Net.HttpWebRequest)
        request.CookieContainer = cookies
        If body IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(body)
            request.GetRequestStream().Write(bytes, 0, bytes.Length)
        End If
        Using response As System.Net.WebResponse = request.GetResponse()
            url = response.ResponseUri.ToString()
            Html = New System.IO.StreamReader(response.GetResponseStream()).ReadToEnd()
        End Using
        Return Html
    End Function

    ''' <summary>
    ''' The first column of the first row a query returns, read from the database the site uses;
    ''' the values are its parameters @p0, @p1 and on.
    ''' </summary>
    Public Shared Function Scalar(ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Using connection As New SqlConnection(ConnectionString)
            connection.Open()
            Dim command As New SqlCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return command.ExecuteScalar()
        End Using
    End Function
End Class
