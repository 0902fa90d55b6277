' Part of the stand-in SQL Server for this project's tests and tries (TDS over loopback onto SQLite):
' one client connection. It answers PRELOGIN and LOGIN7, runs SQL batches and sp_executesql calls on
' its own SQLite connection, and maps the transaction manager requests onto SQLite transactions.
Public Class Session

    ' SQL_Latin1_General_CP1_CI_AS
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared lastSpid As Integer = 50
    Private Shared lastTransaction As Long = 0

    Private Const DoneFinal As Integer = &H0
    Private Const DoneMore As Integer = &H1
    Private Const DoneError As Integer = &H2
    Private Const DoneCount As Integer = &H10

    Private ReadOnly client As TcpClient
    Private ReadOnly network As NetworkStream
    Private ReadOnly database As SqliteConnection
    Private ReadOnly spid As Integer
    Private ReadOnly output As New MemoryStream
    Private ReadOnly w As New BinaryWriter(output)
    Private packetSize As Integer = 4096
    Private transaction As Long = 0

    Public Sub New(ByVal client As TcpClient, ByVal database As SqliteConnection)
        Me.client = client
        Me.network = client.GetStream()
        Me.database = database
        Me.spid = Interlocked.Increment(lastSpid)
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Integer
                Dim message As Byte() = ReadMessage(type)
                If message Is Nothing Then Exit Do
                ' Only these five packet types get an answer; any other, such as an attention
                ' packet sent to cancel a request, is read and dropped with nothing sent back,
                ' whereas SQL Server acknowledges an attention with a DONE token.
                Select Case type
                    Case &H12
                        PreLogin()
                    Case &H10
                        Login(message)
                    Case &H1
                        Batch(message)
                    Case &H3
                        Rpc(message)
                    Case &HE
                        TransactionRequest(message)
                End Select
                Send()
            Loop
        Catch ex As IOException
            ' the client went away
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
        Finally
            database.Dispose()
            client.Close()
        End Try
    End Sub

    ' One request: the payloads of its packets up to the one marked end of message.
    Private Function ReadMessage(ByRef type As Integer) As Byte()
        Dim message As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadFully(header) Then Return Nothing
            type = header(0)
            Dim payload(header(2) * 256 + header(3) - 8 - 1) As Byte
            If Not ReadFully(payload) Then Return Nothing
            message.Write(payload, 0, payload.Length)
        Loop Until (header(1) And &H1) <> 0
        Return message.ToArray()
    End Function

    Private Function ReadFully(ByVal buffer As Byte()) As Boolean
        Dim count As Integer = 0
        Do While count < buffer.Length
            Dim read As Integer = network.Read(buffer, count, buffer.Length - count)
            If read = 0 Then Return False
            count += read
        Loop
        Return True
    End Function

    ' Sends what was written as one response, in packets of the agreed size.
    Private Sub Send()
        If output.Length = 0 Then Return
        Dim data As Byte() = output.ToArray()
        output.SetLength(0)
        Dim offset As Integer = 0
        Dim packetId As Integer = 1
        Do
            Dim length As Integer = Math.Min(packetSize - 8, data.Length - offset)
            Dim last As Boolean = offset + length = data.Length
            Dim packet(length + 8 - 1) As Byte
            packet(0) = &H4
            packet(1) = CByte(If(last, 1, 0))
            packet(2) = CByte((length + 8) >> 8)
            packet(3) = CByte((length + 8) And &HFF)
            packet(4) = CByte(spid >> 8)
            packet(5) = CByte(spid And &HFF)
            packet(6) = CByte(packetId And &HFF)
            Buffer.BlockCopy(data, offset, packet, 8, length)
            network.Write(packet, 0, packet.Length)
            offset += length
            packetId += 1
            If last Then Exit Do
        Loop
    End Sub

    ' PRELOGIN: version, no encryption, the instance matches, no MARS.
    Private Sub PreLogin()
        Dim options As Byte()() = {New Byte() {&H10, &H0, &H7, &HD0, &H0, &H0}, New Byte() {&H2}, New Byte() {&H0}, New Byte() {&H0}}
        Dim tokens As Byte() = {&H0, &H1, &H2, &H4}
        Dim offset As Integer = options.Length * 5 + 1
        For index As Integer = 0 To options.Length - 1
            w.Write(tokens(index))
            WriteBigEndian(offset)
            WriteBigEndian(options(index).Length)
            offset += options(index).Length
        Next
        w.Write(CByte(&HFF))
        For Each value As Byte() In options
            w.Write(value)
        Next
    End Sub

    Private Sub WriteBigEndian(ByVal value As Integer)
        w.Write(CByte(value >> 8))
        w.Write(CByte(value And &HFF))
    End Sub

    ' LOGIN7: any login is accepted, with the database and packet size that it asks for.
    Private Sub Login(ByVal message As Byte())
        Dim requestedSize As Integer = BitConverter.ToInt32(message, 8)
        ' The database name is only echoed back in the ENVCHANGE, so an unknown name logs in fine
        ' here, whereas SQL Server refuses a login to a database that does not exist.
        Dim databaseName As String = Encoding.Unicode.GetString(message, BitConverter.ToUInt16(message, 68), BitConverter.ToUInt16(message, 70) * 2)

        WriteEnvChange(1, databaseName, "master")
        WriteEnvChange(7, Collation, New Byte() {})
        Dim programName As String = "SqlServer stand-in"
        w.Write(CByte(&HAD))
        w.Write(CUShort(1 + 4 + 1 + programName.Length * 2 + 4))
        w.Write(CByte(1))
        w.Write(New Byte() {&H74, &H0, &H0, &H4})
        WriteBVarChar(programName)
        w.Write(New Byte() {16, 0, 0, 0})
        WriteEnvChange(4, requestedSize.ToString(), packetSize.ToString())
        WriteDone(&HFD, DoneFinal, 0, 0)
        Send()
        packetSize = requestedSize
    End Sub

    ' A SQL batch: ALL_HEADERS, then the text.
    Private Sub Batch(ByVal message As Byte())
        Dim headers As Integer = BitConverter.ToInt32(message, 0)
        Dim sql As String = Encoding.Unicode.GetString(message, headers, message.Length - headers)
        Execute(sql, New List(Of KeyValuePair(Of String, Object)), False)
    End Sub

    ' An RPC: sp_executesql (procedure id 10) with the statement, the parameter declarations and the parameters.
    Private Sub Rpc(ByVal message As Byte())
        Dim r As New BinaryReader(New MemoryStream(message))
        r.BaseStream.Position = r.ReadInt32() + 2
        Dim procedure As Integer = r.ReadUInt16()
        r.ReadUInt16()

        Dim values As New List(Of KeyValuePair(Of String, Object))
        Try
            Do While r.BaseStream.Position < message.Length
                Dim name As String = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
                ' The parameter status byte is skipped, so output parameters are never sent back,
                ' whereas SQL Server returns their values in RETURNVALUE tokens.
                r.ReadByte()
                values.Add(New KeyValuePair(Of String, Object)(name, ReadValue(r)))
            Loop
            If procedure <> 10 Then
                Throw New NotSupportedException("The stand-in SQL Server runs only sp_executesql, not procedure " & procedure)
            End If
        Catch ex As Exception
            WriteError(ex.Message)
            WriteDone(&HFE, DoneError, &HE0, 0)
            Return
        End Try

        ' Only the statement and the values after the declaration string are used; the
        ' declarations are ignored, so values are bound as SQLite types them rather than converted
        ' to the declared types as SQL Server does.
        Execute(CStr(values(0).Value), values.Skip(2).ToList(), True)
        w.Write(CByte(&H79))
        w.Write(0)
        WriteDone(&HFE, DoneFinal, &HE0, 0)
    End Sub

    ' A parameter value: TYPE_INFO, then the value, as SQLite binds it.
    Private Function ReadValue(ByVal r As BinaryReader) As Object
        Dim type As Byte = r.ReadByte()
        Select Case type
            Case &H26
                ' INTN of an Integer
                r.ReadByte()
                Return BitConverter.ToInt32(r.ReadBytes(r.ReadByte()), 0)
            Case &HE7, &HA5
                ' NVARCHAR, VARBINARY; a maximum length of FFFF means PLP
                Dim maxLength As Integer = r.ReadUInt16()
                If type = &HE7 Then r.ReadBytes(5)
                If maxLength = &HFFFF Then Return Decode(type, ReadPlp(r))
                Dim length As Integer = r.ReadUInt16()
                Return Decode(type, If(length = &HFFFF, Nothing, r.ReadBytes(length)))
            Case &H22
                ' IMAGE
                r.ReadInt32()
                Dim length As Integer = r.ReadInt32()
                Return Decode(type, If(length = -1, Nothing, r.ReadBytes(length)))
            Case Else
                Throw New NotSupportedException("The stand-in SQL Server does not take parameters of TDS type 0x" & Hex(type))
        End Select
    End Function

    Private Function ReadPlp(ByVal r As BinaryReader) As Byte()
        If r.ReadUInt64() = ULong.MaxValue Then Return Nothing
        Dim data As New MemoryStream
        Do
            Dim chunk As Integer = CInt(r.ReadUInt32())
            If chunk = 0 Then Exit Do
            data.Write(r.ReadBytes(chunk), 0, chunk)
        Loop
        Return data.ToArray()
    End Function

    Private Function Decode(ByVal type As Byte, ByVal data As Byte()) As Object
        If data Is Nothing Then Return DBNull.Value
        If type = &HE7 Then Return Encoding.Unicode.GetString(data)
        Return data
    End Function

    ' Transaction manager requests: begin, commit and roll back a transaction.
    Private Sub TransactionRequest(ByVal message As Byte())
        ' Only the request type is read; for a begin request SQL Server also takes an isolation
        ' level and a transaction name, which are ignored here.
        Dim request As Integer = BitConverter.ToUInt16(message, BitConverter.ToInt32(message, 0))
        Try
            Select Case request
                Case 5
                    Program.Execute(database, "BEGIN")
                    transaction = Interlocked.Increment(lastTransaction)
                    WriteEnvChange(8, BitConverter.GetBytes(transaction), New Byte() {})
                Case 7, 8
                    Program.Execute(database, If(request = 7, "COMMIT", "ROLLBACK"))
                    WriteEnvChange(If(request = 7, 9, 10), New Byte() {}, BitConverter.GetBytes(transaction))
                    transaction = 0
                Case Else
                    Throw New NotSupportedException("The stand-in SQL Server does not take transaction request " & request)
            End Select
            WriteDone(&HFD, DoneFinal, 0, 0)
        Catch ex As Exception
            WriteError(ex.Message)
            WriteDone(&HFD, DoneError, 0, 0)
        End Try
    End Sub

    ' Runs the statements of a batch, or of an sp_executesql call (inProcedure), one after the other.
    Private Sub Execute(ByVal sql As String, ByVal parameters As List(Of KeyValuePair(Of String, Object)), ByVal inProcedure As Boolean)
        Dim doneToken As Integer = If(inProcedure, &HFF, &HFD)
        ' The text is rewritten by SqlText and then run by SQLite, so T-SQL works here only as far
        ' as Rewrite maps it onto SQLite syntax.
        Dim statements As List(Of String) = Split(Rewrite(sql))
        For index As Integer = 0 To statements.Count - 1
            Dim more As Integer = If(inProcedure OrElse index < statements.Count - 1, DoneMore, DoneFinal)
            Try
                RunStatement(statements(index), parameters, doneToken, more)
            Catch ex As Exception
                WriteError(ex.Message)
                WriteDone(doneToken, DoneError Or If(inProcedure, DoneMore, DoneFinal), 0, 0)
                ' The first failing statement ends the whole batch here, whereas SQL Server runs
                ' on past many statement-level errors, such as a constraint violation, unless
                ' XACT_ABORT is on.
                Exit For
            End Try
        Next
    End Sub

    ' One statement: its rows, if it gives rows, and the count of rows that it touched.
    Private Sub RunStatement(ByVal sql As String, ByVal parameters As List(Of KeyValuePair(Of String, Object)), ByVal doneToken As Integer, ByVal more As Integer)
        Dim verb As String = Regex.Match(sql, "^\s*(\w+)").Groups(1).Value.ToUpper()
        Dim command As Integer = 0
        Select Case verb
            Case "SELECT"
                command = &HC1
            Case "INSERT"
                command = &HC3
            Case "DELETE"
                command = &HC4
            Case "UPDATE"
                command = &HC5
        End Select

        Dim names As New List(Of String)
        Dim declared As New List(Of Type)
        Dim rows As New List(Of Object())
        Dim affected As Integer
        Using sqlite As New SqliteCommand(sql, database)
            For Each parameter As KeyValuePair(Of String, Object) In parameters
                If Regex.IsMatch(sql, Regex.Escape(parameter.Key) & "\b", RegexOptions.IgnoreCase) Then
                    sqlite.Parameters.AddWithValue(parameter.Key, parameter.Value)
                End If
            Next
            Using reader As SqliteDataReader = sqlite.ExecuteReader()
                For column As Integer = 0 To reader.FieldCount - 1
                    names.Add(reader.GetName(column))
                    declared.Add(reader.GetFieldType(column))
                Next
                Do While reader.Read()
                    Dim values(reader.FieldCount - 1) As Object
                    reader.GetValues(values)
                    rows.Add(values)
                Loop
                affected = reader.RecordsAffected
            End Using
        End Using

        If names.Count = 0 Then
            If command = &HC3 OrElse command = &HC4 OrElse command = &HC5 Then
                WriteDone(doneToken, more Or DoneCount, command, affected)
            Else
                WriteDone(doneToken, more, command, 0)
            End If
        Else
            WriteRows(names, declared, rows)
            WriteDone(doneToken, more Or DoneCount, If(command = 0, &HC1, command), rows.Count)
        End If
    End Sub

    ' The kinds of column that the stand-in sends.
    Private Enum Kind
        Int4
        Int8
        Float
        Time
        Binary
        Text
    End Enum

    Private Function KindOf(ByVal type As Type) As Kind
        If type Is GetType(Integer) Then Return Kind.Int4
        If type Is GetType(Long) Then Return Kind.Int8
        If type Is GetType(Double) Then Return Kind.Float
        If type Is GetType(DateTime) Then Return Kind.Time
        If type Is GetType(Byte()) Then Return Kind.Binary
        Return Kind.Text
    End Function

    ' COLMETADATA and a ROW for each row; each column's kind comes from its first value, else from its declared type.
    Private Sub WriteRows(ByVal names As List(Of String), ByVal declared As List(Of Type), ByVal rows As List(Of Object()))
        ' Column types are inferred from the SQLite values, so clients see only int, bigint,
        ' float, datetime, varbinary(max) or nvarchar(max), never declared types such as bit,
        ' decimal or nvarchar(n).
        Dim kinds(names.Count - 1) As Kind
        For column As Integer = 0 To names.Count - 1
            Dim index As Integer = column
            Dim first As Object() = rows.FirstOrDefault(Function(row As Object()) row(index) IsNot DBNull.Value AndAlso row(index) IsNot Nothing)
            kinds(column) = KindOf(If(first Is Nothing, declared(column), first(column).GetType()))
        Next

        w.Write(CByte(&H81))
        w.Write(CUShort(names.Count))
        For column As Integer = 0 To names.Count - 1
            w.Write(0)
            w.Write(CUShort(1))
            Select Case kinds(column)
                Case Kind.Int4
                    w.Write(New Byte() {&H26, 4})
                Case Kind.Int8
                    w.Write(New Byte() {&H26, 8})
                Case Kind.Float
                    w.Write(New Byte() {&H6D, 8})
                Case Kind.Time
                    w.Write(New Byte() {&H6F, 8})
                Case Kind.Binary
                    w.Write(New Byte() {&HA5, &HFF, &HFF})
                Case Else
                    w.Write(New Byte() {&HE7, &HFF, &HFF})
                    w.Write(Collation)
            End Select
            WriteBVarChar(Left(names(column), 128))
        Next

        For Each row As Object() In rows
            w.Write(CByte(&HD1))
            For column As Integer = 0 To names.Count - 1
                WriteValue(kinds(column), row(column))
            Next
        Next
    End Sub

    Private Sub WriteValue(ByVal valueKind As Kind, ByVal value As Object)
        Dim isNull As Boolean = value Is Nothing OrElse value Is DBNull.Value
        Select Case valueKind
            Case Kind.Binary, Kind.Text
                If isNull Then
                    w.Write(ULong.MaxValue)
                    Return
                End If
                Dim data As Byte() = If(valueKind = Kind.Binary, CType(value, Byte()), Encoding.Unicode.GetBytes(Convert.ToString(value, CultureInfo.InvariantCulture)))
                w.Write(CULng(data.Length))
                If data.Length > 0 Then
                    w.Write(data.Length)
                    w.Write(data)
                End If
                w.Write(0)
            Case Else
                If isNull Then
                    w.Write(CByte(0))
                    Return
                End If
                Select Case valueKind
                    Case Kind.Int4
                        w.Write(CByte(4))
                        w.Write(Convert.ToInt32(value))
                    Case Kind.Int8
                        w.Write(CByte(8))
                        w.Write(Convert.ToInt64(value))
                    Case Kind.Float
                        w.Write(CByte(8))
                        w.Write(Convert.ToDouble(value))
                    Case Kind.Time
                        Dim time As DateTime = CDate(value)
                        Dim days As Integer = (time.Date - New DateTime(1900, 1, 1)).Days
                        Dim ticks As Long = CLng(Math.Round(time.TimeOfDay.TotalMilliseconds * 0.3))
                        If ticks >= 300L * 86400L Then
                            days += 1
                            ticks = 0
                        End If
                        w.Write(CByte(8))
                        w.Write(days)
                        w.Write(CUInt(ticks))
                End Select
        End Select
    End Sub

    Private Sub WriteBVarChar(ByVal text As String)
        w.Write(CByte(text.Length))
        w.Write(Encoding.Unicode.GetBytes(text))
    End Sub

    Private Sub WriteEnvChange(ByVal type As Integer, ByVal newValue As String, ByVal oldValue As String)
        w.Write(CByte(&HE3))
        w.Write(CUShort(1 + 1 + newValue.Length * 2 + 1 + oldValue.Length * 2))
        w.Write(CByte(type))
        WriteBVarChar(newValue)
        WriteBVarChar(oldValue)
    End Sub

    Private Sub WriteEnvChange(ByVal type As Integer, ByVal newValue As Byte(), ByVal oldValue As Byte())
        w.Write(CByte(&HE3))
        w.Write(CUShort(1 + 1 + newValue.Length + 1 + oldValue.Length))
        w.Write(CByte(type))
        w.Write(CByte(newValue.Length))
        w.Write(newValue)
        w.Write(CByte(oldValue.Length))
        w.Write(oldValue)
    End Sub

    Private Sub WriteDone(ByVal token As Integer, ByVal status As Integer, ByVal command As Integer, ByVal count As Long)
        w.Write(CByte(token))
        w.Write(CUShort(status))
        w.Write(CUShort(command))
        w.Write(count)
    End Sub

    ' An ERROR token of class 16, as SQL Server sends for a failed statement.
    Private Sub WriteError(ByVal message As String)
        message = Left(Regex.Replace(message, "\s*\r?\n\s*", ": "), 2000)
        Dim server As String = "SqlServer stand-in"
        w.Write(CByte(&HAA))
        w.Write(CUShort(4 + 1 + 1 + 2 + message.Length * 2 + 1 + server.Length * 2 + 1 + 4))
        ' Every failure carries this one fixed error number and state 1, with the exception text
        ' as message, whereas SQL Server sends the number and state of the particular error.
        w.Write(50000)
        w.Write(CByte(1))
        w.Write(CByte(16))
        w.Write(CUShort(message.Length))
        w.Write(Encoding.Unicode.GetBytes(message))
        WriteBVarChar(server)
        WriteBVarChar("")
        w.Write(1)
    End Sub

End Class
