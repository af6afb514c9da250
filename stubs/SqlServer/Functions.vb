' T-SQL functions for the SQL Server stand-in, registered with SQLite: GetDate(), DateADD(day, n, d),
' convert(int, x) (the stand-in quotes the first word of the last two), and canondate(x), which
' puts a date into the one form the stand-in keeps in datetime columns.

<SqliteFunction(Name:="getdate", Arguments:=0, FuncType:=FunctionType.Scalar)>
Public Class GetDateFunction
    Inherits SqliteFunction

    Public Overrides Function Invoke(ByVal args() As Object) As Object
        Return CanonDate(DateTime.Now)
    End Function
End Class

<SqliteFunction(Name:="dateadd", Arguments:=3, FuncType:=FunctionType.Scalar)>
Public Class DateAddFunction
    Inherits SqliteFunction

    Public Overrides Function Invoke(ByVal args() As Object) As Object
        Dim s As Object = CanonDate(args(2))
        If IsDBNull(s) OrElse IsDBNull(args(1)) Then Return DBNull.Value
        Dim d As DateTime = DateTime.ParseExact(CStr(s), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        Dim n As Integer = CInt(args(1))
        ' The site's SQL adds days only.
        If Not CStr(args(0)).Equals("day", StringComparison.OrdinalIgnoreCase) Then
            Throw New ArgumentException("DateADD: the stand-in takes the date part day only, not " & CStr(args(0)))
        End If
        Return CanonDate(d.AddDays(n))
    End Function
End Class

<SqliteFunction(Name:="convert", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class ConvertFunction
    Inherits SqliteFunction

    Public Overrides Function Invoke(ByVal args() As Object) As Object
        Dim v As Object = args(1)
        If IsDBNull(v) Then Return v
        ' The site's SQL converts to int only.
        If Not CStr(args(0)).Equals("int", StringComparison.OrdinalIgnoreCase) Then
            Throw New ArgumentException("convert: the stand-in takes int only, not " & CStr(args(0)))
        End If
        If TypeOf v Is String Then Return Long.Parse(CStr(v).Trim(), CultureInfo.InvariantCulture)
        Return CLng(Math.Truncate(CDbl(v)))
    End Function
End Class

<SqliteFunction(Name:="canondate", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class CanonDateFunction
    Inherits SqliteFunction

    Public Overrides Function Invoke(ByVal args() As Object) As Object
        Return CanonDate(args(0))
    End Function
End Class
