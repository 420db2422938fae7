' SQL Server stand-in for the harness's IXVERA_Cust database. It listens where "(local)" leads
' (this machine, port 1433), speaks enough TDS 7.4 for Mono's System.Data.SqlClient (PRELOGIN
' without encryption, LOGIN7, SQL batches) and runs the T-SQL that it is sent on SQLite, turned
' into SQLite's dialect. It loads the sample database IXVERA_Cust.sql beside it at start.
Module SqlServer

    ''' <summary>
    ''' One in-memory SQLite database serves every connection and every database name, and it lasts
    ''' only as long as the process, so a change made by one client is seen by all later ones.
    ''' </summary>
    Private ReadOnly db As New SqliteConnection("Data Source=:memory:")
    Private Const PacketSize As Integer = 4096

    Sub Main()
        db.Open()
        db.CreateFunction("DATEPART", New Func(Of String, String, Long)(AddressOf DatePartOf), True)
        db.CreateFunction("DATENAME", New Func(Of String, String, String)(AddressOf DateNameOf), True)
        Using load As SqliteCommand = db.CreateCommand()
            load.CommandText = File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "IXVERA_Cust.sql"))
            load.ExecuteNonQuery()
        End Using
        Dim listener As New TcpListener(IPAddress.Any, 1433)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on port 1433")
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim session As New Threading.Thread(Sub() Serve(client))
            session.IsBackground = True
            session.Start()
        Loop
    End Sub

    ' One client connection: each request message is answered with one tabular result message.
    Private Sub Serve(ByVal client As TcpClient)
        Try
            Using stream As NetworkStream = client.GetStream()
                Dim type As Byte
                Dim message As Byte() = ReadMessage(stream, type)
                While message IsNot Nothing
                    Select Case type
                        Case &H12 : Send(stream, PreloginAnswer())
                        Case &H10 : Send(stream, LoginAnswer(message))
                        Case &H1 : Send(stream, BatchAnswer(message))
                        Case &H6 : Send(stream, Done(&H20, 0, 0))
                        Case Else : Send(stream, ErrorAnswer("Unsupported TDS message type " & type))
                    End Select
                    message = ReadMessage(stream, type)
                End While
            End Using
        Catch ex As IOException
        End Try
    End Sub

    ' Reads packets up to the one marked end of message; Nothing when the client has gone.
    Private Function ReadMessage(ByVal stream As Stream, ByRef type As Byte) As Byte()
        Dim message As New MemoryStream()
        Dim header(7) As Byte
        Do
            If Not ReadFully(stream, header, 8) Then Return Nothing
            type = header(0)
            Dim body(header(2) * 256 + header(3) - 9) As Byte
            If Not ReadFully(stream, body, body.Length) Then Return Nothing
            message.Write(body, 0, body.Length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Private Function ReadFully(ByVal stream As Stream, ByVal buffer As Byte(), ByVal count As Integer) As Boolean
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = stream.Read(buffer, done, count - done)
            If n = 0 Then Return False
            done += n
        End While
        Return True
    End Function

    ' Sends a tabular result (type 4) in packets of at most PacketSize bytes.
    Private Sub Send(ByVal stream As Stream, ByVal payload As Byte())
        Dim offset As Integer = 0
        Dim packetId As Byte = 1
        Do
            Dim size As Integer = Math.Min(PacketSize - 8, payload.Length - offset)
            Dim last As Boolean = offset + size = payload.Length
            Dim packet(size + 7) As Byte
            packet(0) = 4
            packet(1) = If(last, CByte(1), CByte(0))
            packet(2) = CByte((size + 8) >> 8)
            packet(3) = CByte((size + 8) And &HFF)
            packet(6) = packetId
            Array.Copy(payload, offset, packet, 8, size)
            stream.Write(packet, 0, packet.Length)
            offset += size
            packetId = CByte((packetId + 1) And &HFF)
            If last Then Exit Do
        Loop
    End Sub

    ' PRELOGIN answer: version, encryption not supported (so all stays in the clear), instance
    ' accepted and no MARS.
    Private Function PreloginAnswer() As Byte()
        Dim options As Byte()() = {New Byte() {0, 15, 0, 7, &HD0, 0, 0}, New Byte() {1, 2},
                                   New Byte() {2, 0}, New Byte() {4, 0}}
        Dim answer As New MemoryStream()
        Dim offset As Integer = options.Length * 5 + 1
        For Each opt As Byte() In options
            answer.Write(New Byte() {opt(0), 0, CByte(offset), 0, CByte(opt.Length - 1)}, 0, 5)
            offset += opt.Length - 1
        Next
        answer.WriteByte(&HFF)
        For Each opt As Byte() In options
            answer.Write(opt, 1, opt.Length - 1)
        Next
        Return answer.ToArray()
    End Function

    ' LOGIN7 answer: the database asked for, the packet size, LOGINACK for TDS 7.4 and DONE.
    Private Function LoginAnswer(ByVal login As Byte()) As Byte()
        ' The login is accepted without checking the user name or password, unlike SQL Server;
        ' only the database name is read, through the offset and length fields of LOGIN7.
        Dim database As String = Encoding.Unicode.GetString(login, BitConverter.ToUInt16(login, 68),
                                                            2 * BitConverter.ToUInt16(login, 70))
        Dim answer As New TokenWriter()
        answer.EnvChange(1, database, "master")
        answer.EnvChange(4, CStr(PacketSize), CStr(PacketSize))
        Dim ack As New TokenWriter()
        ack.Bytes(1, &H74, 0, 0, 4)
        ack.BVarChar("Microsoft SQL Server")
        ack.Bytes(15, 0, 7, &HD0)
        answer.Token(&HAD, ack)
        answer.Write(Done(0, 0, 0))
        Return answer.ToArray()
    End Function

    ' SQL batch answer: the result set of the last statement, or an error.
    Private Function BatchAnswer(ByVal batch As Byte()) As Byte()
        Dim headers As Integer = BitConverter.ToInt32(batch, 0)
        Dim sql As String = Encoding.Unicode.GetString(batch, headers, batch.Length - headers)
        Dim rows As New List(Of Object())
        Dim names As New List(Of String)
        Try
            SyncLock db
                Using command As SqliteCommand = db.CreateCommand()
                    command.CommandText = ToSqlite(sql)
                    Using reader As SqliteDataReader = command.ExecuteReader()
                        For i As Integer = 0 To reader.FieldCount - 1
                            names.Add(reader.GetName(i))
                        Next
                        While reader.Read()
                            Dim values(reader.FieldCount - 1) As Object
                            reader.GetValues(values)
                            rows.Add(values)
                        End While
                    End Using
                End Using
            End SyncLock
        Catch ex As Exception
            ' Every failure goes out as error 50000, severity 16, state 1 with SQLite's message,
            ' unlike SQL Server, which sends the number of the actual error.
            Return ErrorAnswer(ex.Message)
        End Try
        If names.Count = 0 Then Return Done(&H10, &HC1, rows.Count)

        ' Column types from the values: text as NVARCHAR, whole numbers as INT, others as MONEY.
        Dim answer As New TokenWriter()
        Dim types(names.Count - 1) As Byte
        answer.Bytes(&H81, CByte(names.Count And &HFF), CByte(names.Count >> 8))
        For i As Integer = 0 To names.Count - 1
            ' Types come from the returned values, not from declared columns as in SQL Server: a
            ' column with no rows, or only nulls and integers, is sent as INT, and doubles become
            ' MONEY, so fractions beyond four places are rounded.
            types(i) = &H26
            For Each row As Object() In rows
                If TypeOf row(i) Is String Then types(i) = &HE7 : Exit For
                If TypeOf row(i) Is Double Then types(i) = &H6E
            Next
            answer.Bytes(0, 0, 0, 0, 1, 0, types(i))
            Select Case types(i)
                Case &HE7 : answer.Bytes(&H40, &H1F, 9, 4, &HD0, 0, &H34)
                Case &H26 : answer.Bytes(4)
                Case &H6E : answer.Bytes(8)
            End Select
            answer.BVarChar(names(i))
        Next
        For Each row As Object() In rows
            answer.Bytes(&HD1)
            For i As Integer = 0 To names.Count - 1
                If row(i) Is DBNull.Value Then
                    answer.Bytes(If(types(i) = &HE7, New Byte() {&HFF, &HFF}, New Byte() {0}))
                    Continue For
                End If
                Select Case types(i)
                    Case &HE7
                        Dim text As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(row(i), CultureInfo.InvariantCulture))
                        answer.Bytes(BitConverter.GetBytes(CUShort(text.Length)))
                        answer.Bytes(text)
                    Case &H26
                        answer.Bytes(4)
                        answer.Bytes(BitConverter.GetBytes(Convert.ToInt32(row(i))))
                    Case &H6E
                        Dim money As Long = CLng(Math.Round(Convert.ToDecimal(row(i)) * 10000D))
                        answer.Bytes(8)
                        answer.Bytes(BitConverter.GetBytes(CInt(money >> 32)))
                        answer.Bytes(BitConverter.GetBytes(CInt(money And &HFFFFFFFFL)))
                End Select
            Next
        Next
        answer.Write(Done(&H10, &HC1, rows.Count))
        Return answer.ToArray()
    End Function

    Private Function ErrorAnswer(ByVal message As String) As Byte()
        Dim err As New TokenWriter()
        err.Bytes(BitConverter.GetBytes(50000))
        err.Bytes(1, 16)
        err.Bytes(BitConverter.GetBytes(CUShort(message.Length)))
        err.Bytes(Encoding.Unicode.GetBytes(message))
        err.BVarChar("(local)")
        err.BVarChar("")
        err.Bytes(1, 0, 0, 0)
        Dim answer As New TokenWriter()
        answer.Token(&HAA, err)
        answer.Write(Done(2, 0, 0))
        Return answer.ToArray()
    End Function

    Private Function Done(ByVal status As Integer, ByVal command As Integer, ByVal count As Long) As Byte()
        Dim token As New TokenWriter()
        token.Bytes(&HFD, CByte(status And &HFF), CByte(status >> 8), CByte(command And &HFF), CByte(command >> 8))
        token.Bytes(BitConverter.GetBytes(count))
        Return token.ToArray()
    End Function

    ' Turns the T-SQL that the harness sends into SQLite's: TOP 100 PERCENT dropped, + joining
    ' strings as ||, the date part of DATEPART and DATENAME passed as text, and date literals such
    ' as '12/31/2001 11:59:59 PM' written as the stored form '2001-12-31 23:59:59'.
    Friend Function ToSqlite(ByVal sql As String) As String
        Dim parts As String() = Regex.Split(sql, "('(?:[^']|'')*')")
        For i As Integer = 0 To parts.Length - 1
            If i Mod 2 = 1 Then
                parts(i) = DateLiteral(parts(i))
            Else
                parts(i) = Regex.Replace(parts(i), "\bTOP\s+100\s+PERCENT\b", "", RegexOptions.IgnoreCase)
                parts(i) = parts(i).Replace("+", "||")
                parts(i) = Regex.Replace(parts(i), "\b(DATEPART|DATENAME)\s*\(\s*(\w+)\s*,", "$1('$2',", RegexOptions.IgnoreCase)
            End If
        Next
        Return String.Concat(parts)
    End Function

    Private Function DateLiteral(ByVal literal As String) As String
        Dim m As Match = Regex.Match(literal, "^'(\d{1,2})/(\d{1,2})/(\d{4})(?:\s+(\d{1,2}):(\d\d):(\d\d)\s*([AP]M)?)?'$", RegexOptions.IgnoreCase)
        If Not m.Success Then Return literal
        Dim hour As Integer = If(m.Groups(4).Success, CInt(m.Groups(4).Value), 0)
        If m.Groups(7).Value.ToUpperInvariant() = "PM" AndAlso hour < 12 Then hour += 12
        If m.Groups(7).Value.ToUpperInvariant() = "AM" AndAlso hour = 12 Then hour = 0
        Dim value As New DateTime(CInt(m.Groups(3).Value), CInt(m.Groups(1).Value), CInt(m.Groups(2).Value), hour,
                                  If(m.Groups(5).Success, CInt(m.Groups(5).Value), 0),
                                  If(m.Groups(6).Success, CInt(m.Groups(6).Value), 0))
        Return "'" & value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
    End Function

    ' SQL Server's DATEPART; week counts as SQL Server's does: week 1 holds January 1st and weeks
    ' begin on Sunday.
    Private Function DatePartOf(ByVal part As String, ByVal value As String) As Long
        Dim d As DateTime = DateTime.Parse(value, CultureInfo.InvariantCulture)
        Select Case part.ToLowerInvariant()
            Case "year", "yy", "yyyy" : Return d.Year
            Case "quarter", "qq", "q" : Return (d.Month - 1) \ 3 + 1
            Case "month", "mm", "m" : Return d.Month
            Case "dayofyear", "dy", "y" : Return d.DayOfYear
            Case "day", "dd", "d" : Return d.Day
            ' Weeks here always begin on Sunday; SQL Server follows SET DATEFIRST, which this stub
            ' ignores.
            Case "week", "wk", "ww" : Return (d.DayOfYear + CInt(New DateTime(d.Year, 1, 1).DayOfWeek) - 1) \ 7 + 1
        End Select
        ' Only year, quarter, month, dayofyear, day and week are known; hour, minute, weekday and
        ' the other parts SQL Server accepts fail here.
        Throw New FormatException("Invalid date part " & part)
    End Function

    Private Function DateNameOf(ByVal part As String, ByVal value As String) As String
        ' Only month gets a name, always the invariant English one whatever the session language;
        ' any other part gives its DATEPART number as text, so weekday fails, though SQL Server
        ' names it.
        If part.ToLowerInvariant() = "month" Then
            Return CultureInfo.InvariantCulture.DateTimeFormat.GetMonthName(DateTime.Parse(value, CultureInfo.InvariantCulture).Month)
        End If
        Return CStr(DatePartOf(part, value))
    End Function

    ' Builds a run of TDS tokens.
    Private Class TokenWriter
        Inherits MemoryStream

        Public Sub Bytes(ByVal ParamArray values As Byte())
            Write(values, 0, values.Length)
        End Sub

        Public Sub BVarChar(ByVal text As String)
            WriteByte(CByte(text.Length))
            Bytes(Encoding.Unicode.GetBytes(text))
        End Sub

        ' A token with a two-byte length before its data.
        Public Sub Token(ByVal type As Byte, ByVal data As TokenWriter)
            Bytes(type, CByte(data.Length And &HFF), CByte(data.Length >> 8))
            Bytes(data.ToArray())
        End Sub

        Public Sub EnvChange(ByVal type As Byte, ByVal newValue As String, ByVal oldValue As String)
            Dim data As New TokenWriter()
            data.Bytes(type)
            data.BVarChar(newValue)
            data.BVarChar(oldValue)
            Token(&HE3, data)
        End Sub
    End Class

End Module
