' T-SQL functions for the SQL Server stand-in, registered with SQLite: GetDate(), DateADD(part, n, d),
' convert(type, x) (the stand-in quotes the first word of the last two), and canondate(x), which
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
        Select Case CStr(args(0)).ToLowerInvariant()
            Case "year", "yy", "yyyy" : d = d.AddYears(n)
            Case "month", "mm", "m" : d = d.AddMonths(n)
            Case "week", "wk", "ww" : d = d.AddDays(7 * n)
            Case "day", "dd", "d" : d = d.AddDays(n)
            Case "hour", "hh" : d = d.AddHours(n)
            Case "minute", "mi", "n" : d = d.AddMinutes(n)
            Case "second", "ss", "s" : d = d.AddSeconds(n)
            Case Else : Throw New ArgumentException("DateADD: unknown date part " & CStr(args(0)))
        End Select
        Return CanonDate(d)
    End Function
End Class

<SqliteFunction(Name:="convert", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class ConvertFunction
    Inherits SqliteFunction

    Public Overrides Function Invoke(ByVal args() As Object) As Object
        Dim v As Object = args(1)
        If IsDBNull(v) Then Return v
        Select Case CStr(args(0)).ToLowerInvariant()
            Case "int", "bigint", "smallint", "tinyint"
                If TypeOf v Is String Then Return Long.Parse(CStr(v).Trim(), CultureInfo.InvariantCulture)
                Return CLng(Math.Truncate(CDbl(v)))
            Case "datetime", "smalldatetime"
                Return CanonDate(v)
            Case "float", "real", "money", "decimal", "numeric"
                Return Double.Parse(Convert.ToString(v, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture)
            Case Else
                Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Select
    End Function
End Class

<SqliteFunction(Name:="canondate", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class CanonDateFunction
    Inherits SqliteFunction

    Public Overrides Function Invoke(ByVal args() As Object) As Object
        Return CanonDate(args(0))
    End Function
End Class
