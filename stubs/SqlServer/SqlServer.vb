' Stand-in for Microsoft SQL Server, which cannot be had on these machines. It listens on loopback
' port 1433 (127.0.0.1 and ::1), speaks the TDS protocol as Mono's System.Data.SqlClient uses it
' (prelogin without encryption, login, SQL batches, sp_executesql calls) and hands every statement,
' rewritten from T-SQL, to SQLite through Mono.Data.Sqlite on one database file. A missing database
' file is built from the T-SQL script given on the command line.
' Start: mono SqlServer.exe <database file> <path to Movies.sql>
Module SqlServer
    Const DateFormat As String = "yyyy-MM-dd HH:mm:ss"
    ' SQL_Latin1_General_CP1_CI_AS: LCID 1033, case-insensitive, sort id 52 (code page 1252).
    ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    ReadOnly Ansi As Encoding = Encoding.GetEncoding(1252)
    ReadOnly DbLock As New Object
    ' Column name -> whether its declared type is character data; tells `+` joining from adding.
    ReadOnly TextCols As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
    Dim Db As SqliteConnection

    Sub Main(ByVal args As String())
        If args.Length <> 2 Then
            Console.Error.WriteLine("usage: mono SqlServer.exe <database file> <path to Movies.sql>")
            Environment.Exit(2)
        End If
        For Each f As Type In New Type() {GetType(CanonDateFunction), GetType(GetDateFunction), GetType(DateAddFunction), GetType(ConvertFunction)}
            SqliteFunction.RegisterFunction(f)
        Next
        Dim isNew As Boolean = Not File.Exists(args(0))
        Db = New SqliteConnection("Data Source=" & args(0) & ";Version=3")
        Db.Open()
        LoadColumns()
        If isNew Then
            Dim failed As String = RunBatch(File.ReadAllText(args(1)), Nothing, New BinaryWriter(Stream.Null), False)
            If Not failed Is Nothing Then
                Db.Close()
                File.Delete(args(0))
                Console.Error.WriteLine("SqlServer: " & args(1) & ": " & failed)
                Environment.Exit(1)
            End If
        End If
        For Each ip As IPAddress In New IPAddress() {IPAddress.Loopback, IPAddress.IPv6Loopback}
            Try
                Dim listener As New TcpListener(ip, 1433)
                listener.Start()
                Dim t As New Thread(Sub() Accept(listener))
                t.IsBackground = True
                t.Start()
            Catch ex As SocketException
                Console.Error.WriteLine("SqlServer: cannot listen on " & ip.ToString() & " port 1433: " & ex.Message)
                If ip.Equals(IPAddress.Loopback) Then Environment.Exit(1) ' ::1 is optional
            End Try
        Next
        Console.WriteLine("SqlServer stand-in: listening on port 1433, database " & args(0))
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Sub Accept(ByVal listener As TcpListener)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            client.NoDelay = True
            Dim t As New Thread(Sub() Serve(client))
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

    ' One connection: each request message gets its whole answer before the next is read.
    Sub Serve(ByVal client As TcpClient)
        Dim packetSize As Integer = 4096
        Try
            Dim s As NetworkStream = client.GetStream()
            Do
                Dim type As Byte
                Dim msg As Byte() = ReadMessage(s, type)
                If msg Is Nothing Then Exit Do
                Dim ms As New MemoryStream
                Dim newSize As Integer = packetSize
                Try
                    newSize = Answer(type, msg, New BinaryWriter(ms), packetSize)
                Catch ex As Exception
                    ' A request the stand-in cannot read is answered with an error.
                    ms.SetLength(0)
                    Dim w As New BinaryWriter(ms)
                    WriteError(w, ex.Message)
                    Done(w, &HFD, 2, 0, 0)
                End Try
                Send(s, ms.ToArray(), packetSize)
                packetSize = newSize
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.Error.WriteLine("SqlServer: " & ex.ToString())
        Finally
            client.Close()
        End Try
    End Sub

    ' Writes the answer to one request; returns the packet size from then on.
    Function Answer(ByVal type As Byte, ByVal msg As Byte(), ByVal w As BinaryWriter, ByVal packetSize As Integer) As Integer
        Select Case type
            Case &H12 ' PRELOGIN: version 11.0.2100, encryption not supported, no instance, no MARS
                w.Write(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF, _
                                    11, 0, 8, &H34, 0, 0, 2, 0, 0})
            Case &H10 ' LOGIN7
                Return Login(msg, w)
            Case 1 ' SQL batch, after its ALL_HEADERS
                Dim skip As Integer = BitConverter.ToInt32(msg, 0)
                RunBatch(Encoding.Unicode.GetString(msg, skip, msg.Length - skip), Nothing, w, False)
            Case 3 ' RPC
                Rpc(msg, w)
            Case 6 ' attention: the answer to the request went out whole already
                Done(w, &HFD, &H20, 0, 0)
            Case Else
                Throw New NotSupportedException("The stand-in does not take TDS messages of type " & type & ".")
        End Select
        Return packetSize
    End Function

    ' Reads one message (all its packets; reset-connection status bits need nothing here).
    Function ReadMessage(ByVal s As Stream, ByRef type As Byte) As Byte()
        Dim ms As New MemoryStream
        Dim h(7) As Byte
        Do
            If Not ReadFull(s, h) Then Return Nothing
            type = h(0)
            Dim body((CInt(h(2)) << 8 Or h(3)) - 9) As Byte
            If Not ReadFull(s, body) Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (h(1) And 1) <> 0 Then Return ms.ToArray()
        Loop
    End Function

    Function ReadFull(ByVal s As Stream, ByVal buf As Byte()) As Boolean
        Dim got As Integer = 0
        While got < buf.Length
            Dim n As Integer = s.Read(buf, got, buf.Length - got)
            If n <= 0 Then Return False
            got += n
        End While
        Return True
    End Function

    ' Sends a reply as tabular-result packets no larger than the agreed packet size.
    Sub Send(ByVal s As Stream, ByVal data As Byte(), ByVal size As Integer)
        Dim pos As Integer = 0
        Dim id As Integer = 1
        Do
            Dim n As Integer = Math.Min(size - 8, data.Length - pos)
            Dim last As Boolean = pos + n >= data.Length
            Dim pkt(n + 7) As Byte
            pkt(0) = 4
            pkt(1) = If(last, 1, 0)
            pkt(2) = CByte((n + 8) >> 8)
            pkt(3) = CByte((n + 8) And &HFF)
            pkt(6) = CByte(id And &HFF)
            Array.Copy(data, pos, pkt, 8, n)
            s.Write(pkt, 0, pkt.Length)
            pos += n
            id += 1
            If last Then Exit Do
        Loop
    End Sub

    ' Accepts any login; answers with the database, collation, login acknowledgement (TDS 7.4)
    ' and packet size. Returns the packet size the client asked for.
    Function Login(ByVal b As Byte(), ByVal w As BinaryWriter) As Integer
        Dim size As Integer = BitConverter.ToInt32(b, 8)
        If size < 512 Then size = 4096
        Dim dbLen As Integer = BitConverter.ToUInt16(b, 70)
        ' A login without a database name is given Movies, and any name is only echoed back,
        ' because every connection uses the one SQLite file. SQL Server instead opens the named
        ' database or the login's default one.
        Dim dbName As String = If(dbLen > 0, Encoding.Unicode.GetString(b, BitConverter.ToUInt16(b, 68), dbLen * 2), "Movies")
        EnvChange(w, 1, BVar(dbName), BVar("master"))
        EnvChange(w, 7, Concat(New Byte() {5}, Collation), New Byte() {0})
        Dim ack As New MemoryStream
        ack.WriteByte(1)
        ack.Write(New Byte() {&H74, 0, 0, 4}, 0, 4)
        Dim prog As Byte() = Concat(BVar("SqlServer stand-in"), New Byte() {11, 0, 8, &H34})
        ack.Write(prog, 0, prog.Length)
        Token(w, &HAD, ack.ToArray())
        EnvChange(w, 4, BVar(size.ToString()), BVar("4096"))
        Done(w, &HFD, 0, 0, 0)
        Return size
    End Function

    ' An RPC call: sp_executesql with the statement, its parameter list and the parameters.
    Sub Rpc(ByVal b As Byte(), ByVal w As BinaryWriter)
        Dim p As Integer = BitConverter.ToInt32(b, 0)
        Dim nameLen As Integer = BitConverter.ToUInt16(b, p)
        Dim proc As String
        If nameLen = &HFFFF Then
            proc = If(BitConverter.ToUInt16(b, p + 2) = 10, "sp_executesql", "procedure " & BitConverter.ToUInt16(b, p + 2))
            p += 4
        Else
            proc = Encoding.Unicode.GetString(b, p + 2, nameLen * 2)
            p += 2 + nameLen * 2
        End If
        p += 2 ' option flags
        Dim values As New List(Of Object)
        Dim params As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        While p < b.Length
            Dim name As String = Encoding.Unicode.GetString(b, p + 1, b(p) * 2)
            p += 2 + b(p) * 2 ' name, status flags
            Dim v As Object = ReadValue(b, p)
            values.Add(v)
            If name <> "" Then params(name) = v
        End While
        If Not proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) OrElse values.Count = 0 Then
            WriteError(w, "Could not find stored procedure '" & proc & "'.", 2812)
            Done(w, &HFE, 2, 0, 0)
        Else
            RunBatch(CStr(values(0)), params, w, True)
        End If
    End Sub

    ' One parameter value (TYPE_INFO then the value) as a .NET value, DBNull for NULL.
    Function ReadValue(ByVal b As Byte(), ByRef p As Integer) As Object
        Dim t As Byte = b(p)
        p += 1
        Dim len As Integer
        Select Case t
            Case &H30, &H32 : len = 1 ' tinyint, bit
            Case &H34 : len = 2 ' smallint
            Case &H38, &H3A, &H3B, &H7A : len = 4 ' int, smalldatetime, real, smallmoney
            Case &H3C, &H3D, &H3E, &H7F : len = 8 ' money, datetime, float, bigint
            Case &H26, &H68, &H6D, &H6E, &H6F ' intn, bitn, floatn, moneyn, datetimen
                len = b(p + 1)
                p += 2
            Case &H6A, &H6C ' decimal, numeric
                Dim scale As Byte = b(p + 2)
                len = b(p + 3)
                p += 4
                If len = 0 Then Return DBNull.Value
                Dim mag(15) As Byte
                Array.Copy(b, p + 1, mag, 0, len - 1)
                Dim d As New Decimal(BitConverter.ToInt32(mag, 0), BitConverter.ToInt32(mag, 4), BitConverter.ToInt32(mag, 8), b(p) = 0, scale)
                p += len
                Return d
            Case &HA7, &HAF, &HE7, &HEF, &HA5, &HAD ' varchar, char, nvarchar, nchar, varbinary, binary
                Dim max As Integer = BitConverter.ToUInt16(b, p)
                p += If(t = &HA5 OrElse t = &HAD, 2, 7)
                If max = &HFFFF Then Return Decode(t, ReadPlp(b, p)) ' (max)
                len = BitConverter.ToUInt16(b, p)
                p += 2
                If len = &HFFFF Then Return DBNull.Value
                p += len
                Return Decode(t, Slice(b, p - len, len))
            Case &H63, &H23, &H22 ' ntext, text, image: 4-byte lengths
                p += If(t = &H22, 4, 9)
                len = BitConverter.ToInt32(b, p)
                p += 4
                If len = -1 Then Return DBNull.Value
                p += len
                Return Decode(t, Slice(b, p - len, len))
            Case Else
                Throw New NotSupportedException("The stand-in does not take parameters of TDS type 0x" & Hex(t) & ".")
        End Select
        If len = 0 Then Return DBNull.Value
        p += len
        Return Fixed(t, b, p - len, len)
    End Function

    Function Fixed(ByVal t As Byte, ByVal b As Byte(), ByVal p As Integer, ByVal len As Integer) As Object
        Select Case t
            Case &H6D, &H3B, &H3E
                Return If(len = 4, CDbl(BitConverter.ToSingle(b, p)), BitConverter.ToDouble(b, p))
            Case &H6E, &H3C, &H7A
                Dim raw As Long = If(len = 4, BitConverter.ToInt32(b, p), (CLng(BitConverter.ToInt32(b, p)) << 32) Or BitConverter.ToUInt32(b, p + 4))
                Return raw / 10000D
            Case &H6F, &H3D, &H3A
                If len = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, p)).AddMinutes(BitConverter.ToUInt16(b, p + 2))
                Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, p)).AddTicks(CLng(BitConverter.ToUInt32(b, p + 4)) * 100000 \ 3)
            Case Else
                Select Case len
                    Case 1 : Return CInt(b(p))
                    Case 2 : Return CInt(BitConverter.ToInt16(b, p))
                    Case 4 : Return BitConverter.ToInt32(b, p)
                    Case Else : Return BitConverter.ToInt64(b, p)
                End Select
        End Select
    End Function

    Function ReadPlp(ByVal b As Byte(), ByRef p As Integer) As Byte()
        Dim total As ULong = BitConverter.ToUInt64(b, p)
        p += 8
        If total = ULong.MaxValue Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim n As Integer = BitConverter.ToInt32(b, p)
            p += 4
            If n = 0 Then Return ms.ToArray()
            ms.Write(b, p, n)
            p += n
        Loop
    End Function

    Function Decode(ByVal t As Byte, ByVal data As Byte()) As Object
        If data Is Nothing Then Return DBNull.Value
        Select Case t
            Case &HE7, &HEF, &H63 : Return Encoding.Unicode.GetString(data)
            Case &HA7, &HAF, &H23 : Return Ansi.GetString(data)
            Case Else : Return data
        End Select
    End Function

    ' Runs a batch statement by statement, each answered with its own result or row count; stops at
    ' the first failing statement with an ERROR token. Returns that statement's message, if any.
    Function RunBatch(ByVal sql As String, ByVal params As Dictionary(Of String, Object), ByVal w As BinaryWriter, ByVal rpc As Boolean) As String
        Dim failed As String = Nothing
        Dim count As Integer
        ' One lock serialises statements from all connections, whereas SQL Server runs sessions
        ' concurrently.
        SyncLock DbLock
            Try
                Dim statements As List(Of String) = Translate(sql)
                count = statements.Count
                For i As Integer = 0 To count - 1
                    w.Write(RunStatement(statements(i), params, If(rpc, &HFF, &HFD), If(rpc OrElse i < count - 1, 1, 0)))
                Next
            Catch ex As Exception
                ' SQLite puts its general message before the particular one.
                failed = Regex.Match(ex.Message, "[^\r\n]*$").Value
            End Try
        End SyncLock
        If Not failed Is Nothing Then
            WriteError(w, failed)
            Done(w, If(rpc, &HFE, &HFD), 2, 0, 0)
        ElseIf rpc Then
            w.Write(CByte(&H79)) ' return status 0
            w.Write(0I)
            Done(w, &HFE, 0, 0, 0)
        ElseIf count = 0 Then
            Done(w, &HFD, 0, 0, 0)
        End If
        Return failed
    End Function

    ' The T-SQL the site uses, as SQLite takes it, split into statements at `;`.
    Function Translate(ByVal sql As String) As List(Of String)
        Dim literals As New List(Of String)
        Dim s As String = Regex.Replace(sql, "'(?:[^']|'')*'|--[^\n]*", Function(m As Match)
                                                                             If m.Value.StartsWith("-") Then Return ""
                                                                             literals.Add(m.Value)
                                                                             Return ChrW(1) & (literals.Count - 1) & ChrW(1)
                                                                         End Function)
        s = Regex.Replace(s, "\bdbo\.", "", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "\bIsNull\s*\(", "ifnull(", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "\bsubstring\s*\(", "substr(", RegexOptions.IgnoreCase)
        ' convert(int, x) and DateADD(day, n, d) take their first argument as a word.
        s = Regex.Replace(s, "\b(convert|dateadd)\s*\(\s*(\w+)\s*,", "$1('$2',", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "(?<=(?<l>\x01\d+\x01|[@\w.\[\]]+)\s*)\+(?=\s*(?<r>\x01\d+\x01|[@\w.\[\]]+))", AddressOf Plus)
        Dim statements As New List(Of String)
        For Each part As String In s.Split(";"c)
            If part.Trim() <> "" Then statements.Add(Regex.Replace(part, "\x01(\d+)\x01", Function(m As Match) literals(CInt(m.Groups(1).Value))))
        Next
        Return statements
    End Function

    ' `+` joins strings when an operand is a string literal or character column and none is a number.
    Function Plus(ByVal m As Match) As String
        Dim l As String = OperandKind(m.Groups("l").Value)
        Dim r As String = OperandKind(m.Groups("r").Value)
        Return If(l <> "n" AndAlso r <> "n" AndAlso (l = "s" OrElse r = "s"), "||", "+")
    End Function

    Function OperandKind(ByVal op As String) As String
        If op.StartsWith(ChrW(1)) Then Return "s"
        If Char.IsDigit(op(0)) Then Return "n"
        Dim isText As Boolean
        If op(0) <> "@"c AndAlso TextCols.TryGetValue(op.Substring(op.LastIndexOf("."c) + 1).Trim("["c, "]"c), isText) Then Return If(isText, "s", "n")
        Return ""
    End Function

    Sub LoadColumns()
        Dim tables As New List(Of String)
        Using cmd As New SqliteCommand("select name from sqlite_master where type = 'table'", Db)
            Using r As SqliteDataReader = cmd.ExecuteReader()
                While r.Read()
                    tables.Add(r.GetString(0))
                End While
            End Using
        End Using
        For Each t As String In tables
            Using cmd As New SqliteCommand("pragma table_info([" & t & "])", Db)
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        TextCols(CStr(r("name"))) = Regex.IsMatch(CStr(r("type")), "char|text", RegexOptions.IgnoreCase)
                    End While
                End Using
            End Using
        Next
    End Sub

    ' One statement: its rows (COLMETADATA, ROW...) or row count, ending in DONE or DONEINPROC.
    Function RunStatement(ByVal sql As String, ByVal params As Dictionary(Of String, Object), ByVal doneToken As Byte, ByVal more As Integer) As Byte()
        Dim ms As New MemoryStream
        Dim w As New BinaryWriter(ms)
        Dim verb As String = Regex.Match(sql, "^\s*(\w+)").Groups(1).Value.ToLowerInvariant()
        ' SET statements are acknowledged with DONE and never run, so session options such as
        ' NOCOUNT or DATEFORMAT have no effect, unlike on SQL Server. Row counts are sent whatever
        ' NOCOUNT says.
        If verb = "set" Then ' session options the client may prefix
            Done(w, doneToken, more, 0, 0)
            Return ms.ToArray()
        End If
        Dim table As String = Regex.Match(sql, "^\s*create\s+table\s+\[?(\w+)", RegexOptions.IgnoreCase).Groups(1).Value
        Dim dates As New List(Of String)
        If table <> "" Then
            ' Character columns compare without case, as under SQL Server's default collation.
            sql = Regex.Replace(sql, "\b(n?(?:var)?char\s*\(\s*\d+\s*\))", "$1 COLLATE NOCASE", RegexOptions.IgnoreCase)
            For Each m As Match In Regex.Matches(sql, "(\w+)\]?\s+(?:small)?datetime\b", RegexOptions.IgnoreCase)
                dates.Add(m.Groups(1).Value)
            Next
        End If
        Using cmd As New SqliteCommand(sql, Db)
            Dim bound As New HashSet(Of String)
            For Each m As Match In Regex.Matches(sql, "@\w+")
                If Not params Is Nothing AndAlso params.ContainsKey(m.Value) AndAlso bound.Add(m.Value) Then
                    cmd.Parameters.Add(New SqliteParameter(m.Value, ToSqlite(params(m.Value))))
                End If
            Next
            Using r As SqliteDataReader = cmd.ExecuteReader()
                If r.FieldCount = 0 Then
                    Dim cmdCode As Integer = Array.IndexOf(New String() {"insert", "delete", "update"}, verb) + &HC3
                    Done(w, doneToken, more Or If(cmdCode > &HC2, &H10, 0), If(cmdCode > &HC2, cmdCode, 0), r.RecordsAffected)
                Else
                    Done(w, doneToken, more Or &H10, &HC1, WriteRows(w, r))
                End If
            End Using
        End Using
        ' Values written to a datetime column are kept in one form, whatever form they came in.
        For Each c As String In dates
            For Each ev As String In New String() {"INSERT", "UPDATE OF [" & c & "]"}
                Using cmd As New SqliteCommand("CREATE TRIGGER [" & table & "_" & c & "_" & ev.Substring(0, 1) & "] AFTER " & ev & " ON [" & table & "] BEGIN " & _
                    "SELECT RAISE(ABORT, 'Conversion failed when converting date and/or time from character string.') WHERE NEW.[" & c & "] IS NOT NULL AND canondate(NEW.[" & c & "]) IS NULL; " & _
                    "UPDATE [" & table & "] SET [" & c & "] = canondate(NEW.[" & c & "]) WHERE rowid = NEW.rowid; END", Db)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        Next
        If table <> "" Then LoadColumns()
        Return ms.ToArray()
    End Function

    Function ToSqlite(ByVal v As Object) As Object
        If TypeOf v Is DateTime Then Return CDate(v).ToString(DateFormat, CultureInfo.InvariantCulture)
        If TypeOf v Is Decimal Then Return CDbl(v)
        Return v
    End Function

    ' Column types come from the declared types of the columns; an expression is typed from its values.
    Function WriteRows(ByVal w As BinaryWriter, ByVal r As SqliteDataReader) As Integer
        Dim n As Integer = r.FieldCount
        Dim kinds(n - 1) As String
        Dim rows As New List(Of Object())
        For i As Integer = 0 To n - 1
            kinds(i) = Regex.Replace(r.GetDataTypeName(i).ToLowerInvariant(), "\s*\(.*", "")
        Next
        While r.Read()
            Dim row(n - 1) As Object
            r.GetValues(row)
            rows.Add(row)
        End While
        w.Write(CByte(&H81))
        w.Write(CShort(n))
        For i As Integer = 0 To n - 1
            kinds(i) = ColumnKind(kinds(i), rows, i)
            w.Write(0I) ' user type
            ' Every column is reported as nullable, whatever its declaration says, while SQL
            ' Server reports NOT NULL columns as not nullable.
            w.Write(CShort(1)) ' nullable
            Select Case kinds(i)
                Case "int" : w.Write(New Byte() {&H26, 4})
                Case "bigint" : w.Write(New Byte() {&H26, 8})
                Case "money" : w.Write(New Byte() {&H6E, 8})
                Case "float" : w.Write(New Byte() {&H6D, 8})
                Case "datetime" : w.Write(New Byte() {&H6F, 8})
                Case Else
                    w.Write(CByte(&HE7))
                    w.Write(CShort(8000))
                    w.Write(Collation)
            End Select
            w.Write(BVar(r.GetName(i)))
        Next
        For Each row As Object() In rows
            w.Write(CByte(&HD1))
            For i As Integer = 0 To n - 1
                WriteValue(w, kinds(i), row(i))
            Next
        Next
        Return rows.Count
    End Function

    Function ColumnKind(ByVal decl As String, ByVal rows As List(Of Object()), ByVal i As Integer) As String
        Select Case decl
            Case "int", "integer", "smallint", "tinyint", "bit" : Return "int"
            Case "bigint" : Return "bigint"
            ' Decimal and numeric columns go out as money, with four decimal places, and
            ' WriteValue rounds any extra places. SQL Server returns them as decimal with their
            ' declared precision and scale.
            Case "money", "smallmoney", "decimal", "numeric" : Return "money"
            Case "float", "real", "double" : Return "float"
            Case "datetime", "smalldatetime", "date" : Return "datetime"
            Case "char", "varchar", "nchar", "nvarchar", "text", "ntext" : Return "nvarchar"
        End Select
        Dim ints As Boolean = True, nums As Boolean = True, dates As Boolean = True, big As Boolean = False, any As Boolean = False
        For Each row As Object() In rows
            Dim v As Object = row(i)
            If IsDBNull(v) Then Continue For
            any = True
            ints = ints AndAlso (TypeOf v Is Long OrElse TypeOf v Is Integer)
            big = big OrElse (ints AndAlso (CLng(v) > Integer.MaxValue OrElse CLng(v) < Integer.MinValue))
            nums = nums AndAlso (TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Double OrElse TypeOf v Is Decimal)
            dates = dates AndAlso TypeOf v Is DateTime
        Next
        If Not any Then Return "nvarchar"
        If ints Then Return If(big, "bigint", "int")
        If nums Then Return "float"
        If dates Then Return "datetime"
        Return "nvarchar"
    End Function

    Sub WriteValue(ByVal w As BinaryWriter, ByVal kind As String, ByVal v As Object)
        If IsDBNull(v) Then
            If kind = "nvarchar" Then w.Write(&HFFFFUS) Else w.Write(CByte(0))
            Return
        End If
        Select Case kind
            Case "int"
                w.Write(CByte(4))
                w.Write(CInt(v))
            Case "bigint"
                w.Write(CByte(8))
                w.Write(CLng(v))
            Case "money"
                Dim raw As Long = CLng(Math.Round(CDec(v) * 10000D))
                w.Write(CByte(8))
                w.Write(CInt(raw >> 32))
                w.Write(CUInt(raw And &HFFFFFFFFL))
            Case "float"
                w.Write(CByte(8))
                w.Write(CDbl(v))
            Case "datetime"
                Dim d As DateTime = If(TypeOf v Is DateTime, CDate(v), DateTime.Parse(CStr(v), CultureInfo.InvariantCulture))
                w.Write(CByte(8))
                w.Write(CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays))
                w.Write(CUInt(d.TimeOfDay.Ticks * 3 \ 100000))
            Case Else
                Dim text As String = If(TypeOf v Is DateTime, CDate(v).ToString(DateFormat, CultureInfo.InvariantCulture), CStr(v))
                ' Text longer than 4000 characters is cut to its first 4000, while SQL Server
                ' returns such values whole.
                Dim b As Byte() = Encoding.Unicode.GetBytes(If(text.Length > 4000, text.Substring(0, 4000), text))
                w.Write(CUShort(b.Length))
                w.Write(b)
        End Select
    End Sub

    ''' <summary>
    ''' Errors carry number 50000 unless a caller passes one, together with SQLite's message text.
    ''' SQL Server reports its own numbers and messages, such as 208 for an unknown object.
    ''' </summary>
    Sub WriteError(ByVal w As BinaryWriter, ByVal message As String, Optional ByVal number As Integer = 50000)
        Dim body As New MemoryStream
        Dim bw As New BinaryWriter(body)
        bw.Write(number)
        bw.Write(CByte(1)) ' state
        bw.Write(CByte(16)) ' class: an error in the statement
        bw.Write(CUShort(message.Length))
        bw.Write(Encoding.Unicode.GetBytes(message))
        bw.Write(BVar("SqlServer"))
        bw.Write(BVar(""))
        bw.Write(1I) ' line
        Token(w, &HAA, body.ToArray())
    End Sub

    Sub Done(ByVal w As BinaryWriter, ByVal token As Byte, ByVal status As Integer, ByVal cmd As Integer, ByVal count As Long)
        w.Write(token)
        w.Write(CUShort(status))
        w.Write(CUShort(cmd))
        w.Write(Math.Max(count, 0L))
    End Sub

    Sub EnvChange(ByVal w As BinaryWriter, ByVal type As Byte, ByVal newValue As Byte(), ByVal oldValue As Byte())
        Token(w, &HE3, Concat(New Byte() {type}, Concat(newValue, oldValue)))
    End Sub

    Sub Token(ByVal w As BinaryWriter, ByVal token As Byte, ByVal body As Byte())
        w.Write(token)
        w.Write(CUShort(body.Length))
        w.Write(body)
    End Sub

    ' A string with a one-byte length in characters (B_VARCHAR).
    Function BVar(ByVal s As String) As Byte()
        Return Concat(New Byte() {CByte(s.Length)}, Encoding.Unicode.GetBytes(s))
    End Function

    Function Concat(ByVal a As Byte(), ByVal b As Byte()) As Byte()
        Dim r(a.Length + b.Length - 1) As Byte
        a.CopyTo(r, 0)
        b.CopyTo(r, a.Length)
        Return r
    End Function

    Function Slice(ByVal b As Byte(), ByVal start As Integer, ByVal len As Integer) As Byte()
        Dim r(len - 1) As Byte
        Array.Copy(b, start, r, 0, len)
        Return r
    End Function

    ' A date in the one form kept in datetime columns, or DBNull when the value is no date.
    Function CanonDate(ByVal v As Object) As Object
        If v Is Nothing OrElse IsDBNull(v) Then Return DBNull.Value
        Dim d As DateTime
        If TypeOf v Is DateTime Then
            d = CDate(v)
        ElseIf Not (DateTime.TryParseExact(CStr(v), DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, d) OrElse _
                    DateTime.TryParse(CStr(v), CultureInfo.CurrentCulture, DateTimeStyles.None, d) OrElse _
                    DateTime.TryParse(CStr(v), CultureInfo.InvariantCulture, DateTimeStyles.None, d)) Then
            Return DBNull.Value
        End If
        Return d.ToString(DateFormat, CultureInfo.InvariantCulture)
    End Function
End Module
