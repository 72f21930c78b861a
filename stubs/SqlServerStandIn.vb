' SQL Server stand-in. Not SQL Server: a small TDS 7.4 server on 127.0.0.1:1433 that lets the
' program's System.Data.SqlClient code run on this machine. Every statement runs as it is on one
' SQLite file, made from the schema when it does not exist; only GETDATE() is added as a function.
' A client's transaction (BeginTransaction) runs on a SQLite connection of its own until it ends.
' Any login is accepted, TLS is not offered, and what SQLite cannot run comes back as a SQL error.
Public Class SqlServerStandIn
    Private Const DoneMore As Integer = &H1, DoneError As Integer = &H2, DoneCount As Integer = &H10, DoneAttn As Integer = &H20
    ' 09 04 D0 00 34: SQL_Latin1_General_CP1_CI_AS, the collation SqlClient sends NVARCHAR parameters with.
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private ReadOnly FilePath As String
    Private ReadOnly Db As SqliteConnection
    Private ReadOnly DbLock As New Object

    Public Sub New(schemaPath As String, databasePath As String)
        Dim isNew As Boolean = Not File.Exists(databasePath)
        FilePath = databasePath
        Db = OpenDatabase()
        If isNew Then
            Using cmd As SqliteCommand = Db.CreateCommand()
                cmd.CommandText = File.ReadAllText(schemaPath)
                cmd.ExecuteNonQuery()
            End Using
        End If
    End Sub

    Private Function OpenDatabase() As SqliteConnection
        Dim connection As New SqliteConnection("Data Source=" & FilePath & ";Pooling=False")
        connection.Open()
        ' GETDATE() here returns text formatted yyyy-MM-dd HH:mm:ss.fff, unlike SQL Server, where
        ' it is a datetime. Only a column declared with DATE in its type is sent back as datetime;
        ' a bare SELECT GETDATE() comes back as a string.
        connection.CreateFunction("GETDATE", Function() DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture))
        Return connection
    End Function

    Public Sub Start()
        Dim listener As New TcpListener(IPAddress.Loopback, 1433)
        listener.Start()
        Dim acceptor As New Thread(Sub()
                                       Do
                                           Dim client As TcpClient = listener.AcceptTcpClient()
                                           Dim worker As New Thread(Sub() Serve(client)) With {.IsBackground = True}
                                           worker.Start()
                                       Loop
                                   End Sub) With {.IsBackground = True}
        acceptor.Start()
    End Sub

    ' One connection: a request (one message of one or more packets up to EOM), then its reply.
    ' A transaction still open when the connection ends or is reset is rolled back.
    Private Sub Serve(client As TcpClient)
        Dim packetSize As Integer = 4096
        Dim tx As SqliteConnection = Nothing
        Try
            Using client
                Dim stream As NetworkStream = client.GetStream()
                Do
                    Dim type, status As Byte
                    Dim message As Byte() = ReadMessage(stream, type, status)
                    If message Is Nothing Then Exit Do
                    ' A reset-connection request only rolls back an open transaction here. SQL
                    ' Server also resets the rest of the session's state.
                    If (status And &H8) <> 0 Then EndTransaction(tx, "ROLLBACK")
                    Dim reply As New MemoryStream()
                    Dim w As New BinaryWriter(reply, Encoding.Unicode)
                    Select Case type
                        Case &H12 : WritePrelogin(w)
                        Case &H10
                            packetSize = BitConverter.ToInt32(message, 8)
                            If packetSize < 512 Then packetSize = 4096
                            WriteLoginAck(w, packetSize)
                        Case &H1
                            Dim headers As Integer = BitConverter.ToInt32(message, 0)
                            Execute(w, Encoding.Unicode.GetString(message, headers, message.Length - headers), New List(Of SqliteParameter), False, tx)
                        Case &H3 : ExecuteRpc(w, message, tx)
                        Case &HE : Transaction(w, message, tx)
                        ' An attention is only acknowledged. Requests are read one at a time after
                        ' the previous reply, so nothing running is cancelled, unlike SQL Server,
                        ' which stops the running request.
                        Case &H6 : WriteDone(w, &HFD, DoneAttn, 0)
                        Case Else : Exit Do
                    End Select
                    Send(stream, reply.ToArray(), packetSize)
                Loop
            End Using
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException
        Finally
            EndTransaction(tx, "ROLLBACK")
        End Try
    End Sub

    Private Shared Function ReadMessage(stream As Stream, ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim message As New MemoryStream()
        Do
            Dim header As Byte() = ReadExactly(stream, 8)
            If header Is Nothing Then Return Nothing
            If message.Length = 0 Then status = header(1)
            type = header(0)
            Dim body As Byte() = ReadExactly(stream, (CInt(header(2)) << 8 Or header(3)) - 8)
            If body Is Nothing Then Return Nothing
            message.Write(body, 0, body.Length)
            If (header(1) And 1) = 1 Then Return message.ToArray()
        Loop
    End Function

    Private Shared Function ReadExactly(stream As Stream, count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = stream.Read(buffer, done, count - done)
            If n = 0 Then Return Nothing
            done += n
        End While
        Return buffer
    End Function

    ' The reply goes out as type 0x04 packets of the negotiated size, the last one marked EOM.
    Private Shared Sub Send(stream As Stream, data As Byte(), packetSize As Integer)
        Dim offset As Integer = 0
        Dim packetId As Integer = 1
        Do
            Dim size As Integer = Math.Min(packetSize - 8, data.Length - offset)
            Dim last As Boolean = offset + size = data.Length
            Dim packet(size + 7) As Byte
            packet(0) = &H4
            packet(1) = If(last, CByte(1), CByte(0))
            packet(2) = CByte((size + 8) >> 8)
            packet(3) = CByte((size + 8) And &HFF)
            packet(6) = CByte(packetId And &HFF)
            Buffer.BlockCopy(data, offset, packet, 8, size)
            stream.Write(packet, 0, packet.Length)
            offset += size
            packetId += 1
            If last Then Exit Do
        Loop
    End Sub

    ' PRELOGIN: VERSION, ENCRYPTION 0x02 (not supported), INSTOPT, THREADID and MARS 0.
    Private Shared Sub WritePrelogin(w As BinaryWriter)
        Dim options As Byte()() = {New Byte() {12, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim offset As Integer = options.Length * 5 + 1
        For i As Integer = 0 To options.Length - 1
            w.Write(CByte(i))
            w.Write(New Byte() {CByte(offset >> 8), CByte(offset And &HFF), 0, CByte(options(i).Length)})
            offset += options(i).Length
        Next
        w.Write(CByte(&HFF))
        For Each value As Byte() In options
            w.Write(value)
        Next
    End Sub

    Private Shared Sub WriteLoginAck(w As BinaryWriter, packetSize As Integer)
        ' Whatever database the login asks for, the reply reports DB_SEQ as current. SQL Server
        ' reports the database it actually opened.
        WriteEnvChange(w, 1, "DB_SEQ", "master")
        w.Write(CByte(&HE3))
        w.Write(CUShort(3 + Collation.Length))
        w.Write(CByte(7))
        w.Write(CByte(Collation.Length))
        w.Write(Collation)
        w.Write(CByte(0))
        WriteEnvChange(w, 4, packetSize.ToString(CultureInfo.InvariantCulture), "4096")
        Dim program As String = "SQL Server stand-in"
        w.Write(CByte(&HAD))
        w.Write(CUShort(10 + program.Length * 2))
        w.Write(CByte(1))
        w.Write(New Byte() {&H74, 0, 0, 4})
        WriteBVarchar(w, program)
        w.Write(New Byte() {12, 0, 7, &HD0})
        WriteDone(w, &HFD, 0, 0)
    End Sub

    Private Shared Sub WriteEnvChange(w As BinaryWriter, type As Byte, newValue As String, oldValue As String)
        w.Write(CByte(&HE3))
        w.Write(CUShort(3 + (newValue.Length + oldValue.Length) * 2))
        w.Write(type)
        WriteBVarchar(w, newValue)
        WriteBVarchar(w, oldValue)
    End Sub

    ' TRANSACTION MANAGER request: TM_BEGIN_XACT (5) opens this client's own SQLite connection and
    ' runs BEGIN there; TM_COMMIT_XACT (7) and TM_ROLLBACK_XACT (8) end it. The reply is ENVCHANGE 8,
    ' 9 or 10 with the transaction descriptor, then DONE.
    Private Sub Transaction(w As BinaryWriter, message As Byte(), ByRef tx As SqliteConnection)
        Dim request As Integer = BitConverter.ToUInt16(message, BitConverter.ToInt32(message, 0))
        Dim descriptor As Byte() = BitConverter.GetBytes(1L)
        Try
            If request = 5 Then
                EndTransaction(tx, "ROLLBACK")
                tx = OpenDatabase()
                Run(tx, "BEGIN")
                WriteTransactionChange(w, 8, descriptor, New Byte() {})
            Else
                EndTransaction(tx, If(request = 7, "COMMIT", "ROLLBACK"))
                WriteTransactionChange(w, If(request = 7, CByte(9), CByte(10)), New Byte() {}, descriptor)
            End If
            WriteDone(w, &HFD, 0, 0)
        Catch ex As SqliteException
            WriteError(w, ex.Message)
            WriteDone(w, &HFD, DoneError, 0)
        End Try
    End Sub

    Private Shared Sub WriteTransactionChange(w As BinaryWriter, type As Byte, newValue As Byte(), oldValue As Byte())
        w.Write(CByte(&HE3))
        w.Write(CUShort(3 + newValue.Length + oldValue.Length))
        w.Write(type)
        w.Write(CByte(newValue.Length))
        w.Write(newValue)
        w.Write(CByte(oldValue.Length))
        w.Write(oldValue)
    End Sub

    ' Ends the client's transaction, if it has one, with COMMIT or ROLLBACK and closes its
    ' connection; closing undoes what a failed COMMIT left.
    Private Shared Sub EndTransaction(ByRef tx As SqliteConnection, statement As String)
        If tx Is Nothing Then Return
        Try
            Run(tx, statement)
        Finally
            tx.Dispose()
            tx = Nothing
        End Try
    End Sub

    Private Shared Sub Run(connection As SqliteConnection, statement As String)
        Using cmd As SqliteCommand = connection.CreateCommand()
            cmd.CommandText = statement
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Shared Sub WriteBVarchar(w As BinaryWriter, text As String)
        w.Write(CByte(text.Length))
        w.Write(Encoding.Unicode.GetBytes(text))
    End Sub

    Private Shared Sub WriteDone(w As BinaryWriter, token As Byte, status As Integer, count As Long)
        w.Write(token)
        w.Write(CUShort(status))
        w.Write(CUShort(If(token = &HFD, &HC1, 0)))
        w.Write(count)
    End Sub

    ' RPC: sp_executesql. Its first parameter is the statement, the second the declarations, which
    ' are skipped; the rest are values bound by name.
    Private Sub ExecuteRpc(w As BinaryWriter, message As Byte(), tx As SqliteConnection)
        Dim p As Integer = BitConverter.ToInt32(message, 0)
        Dim nameLength As Integer = BitConverter.ToUInt16(message, p)
        ' The procedure name or id is skipped unread, so every RPC runs as sp_executesql here,
        ' whereas SQL Server runs the procedure the RPC names.
        p += If(nameLength = &HFFFF, 4, 2 + nameLength * 2) + 2
        Dim statement As String = Nothing
        Dim parameters As New List(Of SqliteParameter)
        Dim index As Integer = 0
        While p < message.Length
            Dim name As String = Encoding.Unicode.GetString(message, p + 1, message(p) * 2)
            p += 1 + message(p) * 2 + 1
            Dim value As Object = ReadValue(message, p)
            If index = 0 Then
                statement = CStr(value)
            ElseIf index > 1 Then
                parameters.Add(New SqliteParameter(name, value))
            End If
            index += 1
        End While
        Execute(w, statement, parameters, True, tx)
    End Sub

    ' A parameter's TYPE_INFO and value: NVARCHAR (PLP when its max length is 0xFFFF) or INTN.
    Private Shared Function ReadValue(message As Byte(), ByRef p As Integer) As Object
        Dim type As Byte = message(p)
        p += 1
        Select Case type
            Case &HE7
                Dim maxLength As Integer = BitConverter.ToUInt16(message, p)
                p += 2 + Collation.Length
                If maxLength = &HFFFF Then
                    Dim total As ULong = BitConverter.ToUInt64(message, p)
                    p += 8
                    If total = ULong.MaxValue Then Return DBNull.Value
                    Dim text As New MemoryStream()
                    Do
                        Dim chunk As Integer = BitConverter.ToInt32(message, p)
                        p += 4
                        If chunk = 0 Then Exit Do
                        text.Write(message, p, chunk)
                        p += chunk
                    Loop
                    Return Encoding.Unicode.GetString(text.ToArray())
                End If
                Dim length As Integer = BitConverter.ToUInt16(message, p)
                p += 2
                If length = &HFFFF Then Return DBNull.Value
                p += length
                Return Encoding.Unicode.GetString(message, p - length, length)
            Case &H26
                Dim size As Integer = message(p + 1)
                p += 2 + size
                Select Case size
                    Case 0 : Return DBNull.Value
                    Case 1 : Return CLng(message(p - 1))
                    Case 2 : Return CLng(BitConverter.ToInt16(message, p - 2))
                    Case 4 : Return CLng(BitConverter.ToInt32(message, p - 4))
                    Case Else : Return BitConverter.ToInt64(message, p - 8)
                End Select
            Case Else
                ' The IOException ends the whole connection in Serve. SQL Server accepts other
                ' parameter types.
                Throw New IOException("parameter type 0x" & type.ToString("X2") & " is not supported")
        End Select
    End Function

    ' Runs the SQL on SQLite and writes each result set (COLMETADATA, ROWs, DONE with the rows
    ' read), or one DONE with the rows changed, or an ERROR and a DONE with DONE_ERROR. In an RPC
    ' each DONE is a DONEINPROC, and RETURNSTATUS and DONEPROC follow. Inside a transaction it runs
    ' on the client's own connection.
    Private Sub Execute(w As BinaryWriter, sql As String, parameters As List(Of SqliteParameter), inProc As Boolean, tx As SqliteConnection)
        Dim token As Byte = If(inProc, CByte(&HFF), CByte(&HFD))
        Dim sets As New List(Of KeyValuePair(Of Byte(), Integer))
        Dim changed As Integer
        Dim status As Integer = 0
        Try
            SyncLock If(tx, DbLock)
                Using cmd As SqliteCommand = If(tx, Db).CreateCommand()
                    cmd.CommandText = sql
                    cmd.Parameters.AddRange(parameters)
                    Using reader As SqliteDataReader = cmd.ExecuteReader()
                        Do
                            If reader.FieldCount > 0 Then
                                Dim one As New MemoryStream()
                                Dim rows As Integer = WriteResultSet(New BinaryWriter(one, Encoding.Unicode), reader)
                                sets.Add(New KeyValuePair(Of Byte(), Integer)(one.ToArray(), rows))
                            End If
                        Loop While reader.NextResult()
                        changed = Math.Max(reader.RecordsAffected, 0)
                    End Using
                End Using
            End SyncLock
            For i As Integer = 0 To sets.Count - 1
                w.Write(sets(i).Key)
                WriteDone(w, token, DoneCount Or If(i < sets.Count - 1, DoneMore, 0), sets(i).Value)
            Next
            If sets.Count = 0 Then WriteDone(w, token, DoneCount, changed)
        Catch ex As Exception When TypeOf ex Is SqliteException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            WriteError(w, ex.Message)
            WriteDone(w, token, DoneError, 0)
            status = DoneError
        End Try
        If inProc Then
            w.Write(CByte(&H79))
            ' The return status is always 0 and no RETURNVALUE tokens are sent. Output parameters
            ' therefore come back unset, unlike SQL Server.
            w.Write(0)
            WriteDone(w, &HFE, status, 0)
        End If
    End Sub

    ' COLMETADATA typed from each column's declared type, then one ROW a row; returns the rows.
    Private Shared Function WriteResultSet(w As BinaryWriter, reader As SqliteDataReader) As Integer
        Dim kinds(reader.FieldCount - 1) As String
        w.Write(CByte(&H81))
        w.Write(CUShort(kinds.Length))
        For i As Integer = 0 To kinds.Length - 1
            kinds(i) = Kind(reader, i)
            w.Write(0)
            w.Write(CUShort(1))
            Select Case kinds(i)
                Case "BIT" : w.Write(New Byte() {&H68, 1})
                Case "INT" : w.Write(New Byte() {&H26, 4})
                Case "BIGINT" : w.Write(New Byte() {&H26, 8})
                Case "DATETIME" : w.Write(New Byte() {&H6F, 8})
                Case Else
                    w.Write(CByte(&HE7))
                    w.Write(CUShort(8000))
                    w.Write(Collation)
            End Select
            WriteBVarchar(w, reader.GetName(i))
        Next
        Dim rows As Integer = 0
        While reader.Read()
            Dim values(kinds.Length - 1) As Object
            reader.GetValues(values)
            rows += 1
            w.Write(CByte(&HD1))
            For i As Integer = 0 To kinds.Length - 1
                Dim v As Object = values(i)
                If IsDBNull(v) Then
                    If kinds(i) = "NVARCHAR" Then w.Write(CUShort(&HFFFF)) Else w.Write(CByte(0))
                    Continue For
                End If
                Select Case kinds(i)
                    Case "BIT"
                        w.Write(CByte(1))
                        w.Write(If(Convert.ToInt64(v, CultureInfo.InvariantCulture) <> 0, CByte(1), CByte(0)))
                    Case "INT"
                        w.Write(CByte(4))
                        w.Write(Convert.ToInt32(v, CultureInfo.InvariantCulture))
                    Case "BIGINT"
                        w.Write(CByte(8))
                        w.Write(Convert.ToInt64(v, CultureInfo.InvariantCulture))
                    Case "DATETIME"
                        Dim d As DateTime = Convert.ToDateTime(v, CultureInfo.InvariantCulture)
                        w.Write(CByte(8))
                        w.Write((d.Date - New DateTime(1900, 1, 1)).Days)
                        w.Write(CUInt(Math.Floor(d.TimeOfDay.TotalMilliseconds * 0.3)))
                    Case Else
                        Dim text As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(v, CultureInfo.InvariantCulture))
                        w.Write(CUShort(text.Length))
                        w.Write(text)
                End Select
            Next
        End While
        Return rows
    End Function

    ' The declared type; a column with none (an expression) is typed by SQLite from its value.
    Private Shared Function Kind(reader As SqliteDataReader, i As Integer) As String
        Dim declared As String = ""
        Try
            declared = reader.GetDataTypeName(i).ToUpperInvariant()
        Catch ex As InvalidOperationException
        End Try
        If declared.Contains("BIT") Then Return "BIT"
        If declared.Contains("BIGINT") OrElse declared = "INTEGER" Then Return "BIGINT"
        If declared.Contains("INT") Then Return "INT"
        If declared.Contains("DATE") Then Return "DATETIME"
        ' Columns of any other declared type, REAL or DECIMAL included, come back as strings. SQL
        ' Server would send their numeric type.
        Return "NVARCHAR"
    End Function

    Private Shared Sub WriteError(w As BinaryWriter, message As String)
        w.Write(CByte(&HAA))
        w.Write(CUShort(14 + message.Length * 2))
        ' Every error carries number 50000 and class 16, so SqlException.Number is 50000 for any
        ' failure. SQL Server sends each error's own number, for example a distinct one for a
        ' unique-index violation.
        w.Write(50000)
        w.Write(CByte(1))
        w.Write(CByte(16))
        w.Write(CUShort(message.Length))
        w.Write(Encoding.Unicode.GetBytes(message))
        WriteBVarchar(w, "")
        WriteBVarchar(w, "")
        w.Write(1)
    End Sub
End Class
