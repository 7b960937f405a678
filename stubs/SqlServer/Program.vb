' Stand-in for SQL Server: answers on 127.0.0.1 the TDS that SqlClient sends (pre-login without
' encryption, login, SQL batches, sp_executesql) and runs each statement on SQLite, in the file
' Talvedex.db of the temp folder, made afresh at each start from the schema file given.
' Usage: SqlServer <schema.sql> <port>
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

Module Program
    Private Db As SqliteConnection

    Sub Main(args As String())
        Dim file = Path.Combine(Path.GetTempPath(), "Talvedex.db")
        IO.File.Delete(file)
        Db = New SqliteConnection("Data Source=" & file)
        Db.Open()
        Call New SqliteCommand(IO.File.ReadAllText(args(0)), Db).ExecuteNonQuery()
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(1)))
        listener.Start()
        Do
            Dim client = listener.AcceptTcpClient()
            Call New Threading.Thread(Sub() Serve(client.GetStream())).Start()
        Loop
    End Sub

    Private Sub Serve(s As NetworkStream)
        Try
            Do
                Dim msg As New MemoryStream, h(7) As Byte
                Do
                    s.ReadExactly(h)
                    Dim body(h(2) * 256 + h(3) - 9) As Byte
                    s.ReadExactly(body)
                    msg.Write(body)
                Loop Until (h(1) And 1) = 1
                Dim w As New BinaryWriter(New MemoryStream, Encoding.Unicode)
                Dim m = msg.ToArray()
                Select Case h(0)
                    Case 18 ' pre-login: version 10.0, encryption not supported
                        w.Write(New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, 255, 10, 0, 0, 0, 0, 0, 2})
                    Case 16 ' login: collation, then LOGINACK for TDS 7.4 from version 10.0
                        ' Any login is acknowledged without checking the user name or password,
                        ' which SQL Server would verify.
                        w.Write(New Byte() {&HE3, 8, 0, 7, 5, 9, 4, &HD0, 0, &H34, 0, &HAD, 10, 0, 1, &H74, 0, 0, 4, 0, 10, 0, 0, 0})
                        Done(w, 0, 0, 0)
                    Case 1
                        Dim p = BitConverter.ToInt32(m, 0)
                        Execute(w, Encoding.Unicode.GetString(m, p, m.Length - p), New Dictionary(Of String, Object))
                    Case 3
                        Rpc(w, m)
                End Select
                Dim data = DirectCast(w.BaseStream, MemoryStream).ToArray(), pos = 0
                Do
                    Dim n = Math.Min(4088, data.Length - pos), last = pos + n = data.Length
                    s.Write(New Byte() {4, If(last, 1, 0), (n + 8) >> 8, (n + 8) And 255, 0, 0, 1, 0})
                    s.Write(data, pos, n)
                    pos += n
                Loop Until pos = data.Length
            Loop
        Catch ex As IOException
        End Try
    End Sub

    ' sp_executesql: the statement, the declaration of its parameters, then their values
    Private Sub Rpc(w As BinaryWriter, m As Byte())
        ' The procedure name or id is skipped unread, so every RPC runs like sp_executesql:
        ' whatever the procedure, the first parameter's value is taken as the statement.
        Dim p = BitConverter.ToInt32(m, 0), nameLength = BitConverter.ToUInt16(m, p)
        p += If(nameLength = &HFFFF, 4, 2 + nameLength * 2) + 2
        Dim parameters As New Dictionary(Of String, Object), sql As String = Nothing
        While p < m.Length
            Dim name = Encoding.Unicode.GetString(m, p + 1, m(p) * 2)
            p += m(p) * 2 + 2
            Dim v = Value(m, p)
            If sql Is Nothing Then sql = v Else If name <> "" Then parameters(name) = v
        End While
        Execute(w, sql, parameters)
    End Sub

    ' One value of TYPE_INFO and data, for the types that SqlClient sends
    Private Function Value(m As Byte(), ByRef p As Integer) As Object
        Dim type = m(p), n As Integer
        p += 1
        Select Case type
            Case &H26, &H68, &H6F ' INTN, BITN, DATETIMN
                n = m(p + 1)
                p += 2 + n
                If n = 0 Then Return Nothing
                If type = &H68 Then Return m(p - 1) <> 0
                If type = &H6F Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(m, p - 8)).AddMilliseconds(BitConverter.ToInt32(m, p - 4) / 0.3)
                Return If(n = 8, BitConverter.ToInt64(m, p - n), If(n = 4, BitConverter.ToInt32(m, p - n), If(n = 2, BitConverter.ToInt16(m, p - n), m(p - 1))))
            Case &H28 ' DATE
                n = m(p)
                p += 1 + n
                Return If(n = 0, Nothing, New DateTime(0).AddDays(m(p - 3) + m(p - 2) * 256 + m(p - 1) * 65536))
            Case &HF0 ' UDT: database, schema and type names, then the bytes as they come
                For i = 1 To 3
                    p += 1 + m(p) * 2
                Next
                Return Plp(m, p)
        End Select
        ' NVARCHAR: maximum length and collation, then the text
        Dim max = BitConverter.ToUInt16(m, p), bytes As Byte()
        p += 7
        If max = &HFFFF Then
            bytes = Plp(m, p)
        Else
            n = BitConverter.ToUInt16(m, p)
            p += 2
            If n = &HFFFF Then Return Nothing
            bytes = m.AsSpan(p, n).ToArray()
            p += n
        End If
        Return If(bytes Is Nothing, Nothing, Encoding.Unicode.GetString(bytes))
    End Function

    ' Partially length-prefixed bytes: a total length, then chunks up to one of length 0
    Private Function Plp(m As Byte(), ByRef p As Integer) As Byte()
        Dim total = BitConverter.ToInt64(m, p), bytes As New MemoryStream
        p += 8
        If total = -1 Then Return Nothing
        Do
            Dim n = BitConverter.ToInt32(m, p)
            bytes.Write(m, p + 4, n)
            p += 4 + n
            If n = 0 Then Return bytes.ToArray()
        Loop
    End Function

    ' Runs the T-SQL on SQLite; each result set goes back typed from its columns' declared types
    Private Sub Execute(w As BinaryWriter, sql As String, parameters As Dictionary(Of String, Object))
        ' All clients share one SQLite connection and run one statement at a time, so their
        ' sessions are not kept apart as SQL Server keeps them.
        SyncLock Db
            Try
                Using cmd As New SqliteCommand(ToSqlite(sql), Db)
                    For Each parameter In parameters
                        cmd.Parameters.AddWithValue(parameter.Key, If(parameter.Value, DBNull.Value))
                    Next
                    Using reader = cmd.ExecuteReader()
                        Do
                            If reader.FieldCount > 0 Then Results(w, reader)
                        Loop While reader.NextResult()
                        Done(w, If(reader.RecordsAffected < 0, 0, &H10), &HC3, reader.RecordsAffected)
                    End Using
                End Using
            Catch ex As Exception
                w.BaseStream.SetLength(0)
                w.Write(CByte(&HAA))
                w.Write(CShort(14 + ex.Message.Length * 2))
                ' Every failure goes back as error 50000, state 1, severity 16, with SQLite's
                ' message, not SQL Server's own error number and text.
                w.Write(50000)
                w.Write(New Byte() {1, 16})
                w.Write(CShort(ex.Message.Length))
                w.Write(ex.Message.ToCharArray())
                w.Write(New Byte() {0, 0, 1, 0, 0, 0})
                Done(w, 2, 0, 0)
            End Try
        End SyncLock
    End Sub

    Private Sub Results(w As BinaryWriter, reader As SqliteDataReader)
        Dim types(reader.FieldCount - 1) As Byte, rows = 0
        w.Write(CByte(&H81))
        w.Write(CShort(reader.FieldCount))
        For i = 0 To reader.FieldCount - 1
            Dim declared = reader.GetDataTypeName(i).ToUpperInvariant()
            ' Only four wire types are chosen, from the declared type name: anything containing
            ' INT is sent as a 4-byte integer (SQL Server sends BIGINT as 8 bytes), and anything
            ' not INT, BIT or DATE is sent as NVARCHAR text.
            Dim info = If(declared.Contains("INT"), New Byte() {&H26, 4}, If(declared.StartsWith("BIT"), New Byte() {&H68, 1},
                       If(declared.Contains("DATE"), New Byte() {&H6F, 8}, New Byte() {&HE7, &H40, &H1F, 9, 4, &HD0, 0, &H34})))
            types(i) = info(0)
            w.Write(0)
            w.Write(CShort(1))
            w.Write(info)
            w.Write(CByte(reader.GetName(i).Length))
            w.Write(reader.GetName(i).ToCharArray())
        Next
        While reader.Read()
            rows += 1
            w.Write(CByte(&HD1))
            For i = 0 To reader.FieldCount - 1
                Dim isNull = reader.IsDBNull(i)
                If types(i) = &HE7 Then
                    Dim text = If(isNull, "", reader.GetString(i))
                    w.Write(CUShort(If(isNull, &HFFFF, text.Length * 2)))
                    w.Write(text.ToCharArray())
                ElseIf isNull Then
                    w.Write(CByte(0))
                ElseIf types(i) = &H26 Then
                    w.Write(CByte(4))
                    w.Write(reader.GetInt32(i))
                ElseIf types(i) = &H68 Then
                    w.Write(New Byte() {1, If(reader.GetBoolean(i), 1, 0)})
                Else
                    Dim time = reader.GetDateTime(i)
                    w.Write(CByte(8))
                    w.Write((time.Date - New DateTime(1900, 1, 1)).Days)
                    w.Write(CInt((time - time.Date).TotalMilliseconds * 0.3))
                End If
            Next
        End While
        Done(w, &H11, &HC1, rows)
    End Sub

    Private Sub Done(w As BinaryWriter, status As Short, command As Short, rows As Long)
        w.Write(CByte(&HFD))
        w.Write(status)
        w.Write(command)
        w.Write(rows)
    End Sub

    ' The smallest rewriting of the T-SQL that SQLite lacks
    Private Function ToSqlite(sql As String) As String
        ' Only these rewrites happen; any other T-SQL reaches SQLite unchanged.
        Dim top = Regex.Match(sql, "(?i)\btop \((\d+)\)")
        sql = Regex.Replace(sql, "(?i)\btop \(\d+\)|\[dbo\]\.", "")
        sql = Regex.Replace(sql, "(?i)\bisnull\(", "ifnull(")
        sql = Regex.Replace(sql, "(?i)\binsert\s+(?!into\b)", "insert into ")
        sql = Regex.Replace(sql, "\bN'", "'")
        sql = Regex.Replace(sql, "(?i)(?<=(\bselect|,)\s*(distinct\s+)?)(\w+)=([\w.]+(\([^()]*\))?)", "$4 AS $3")
        Return If(top.Success, sql & " LIMIT " & top.Groups(1).Value, sql)
    End Function
End Module
