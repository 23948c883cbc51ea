' Stand-in for SQL Server: speaks as much TDS 7.4 as Mono's System.Data.SqlClient uses (no TLS, any
' SQL login) and runs the statements in SQLite, one file <data folder>/<database>.db a database.
' CREATE PROCEDURE is kept in the table procedures of that file; a call runs its body with the
' call's parameters.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>
''' Listens on port 1433 and serves each connection until the client leaves. Login opens the SQLite
''' file of the named database, and that one file serves every later batch and RPC on the
''' connection. Each batch or RPC runs as one SQLite command, and its result sets, affected count or
''' error go back as TDS tokens.
''' </summary>
Public Class SqlServer

    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private ReadOnly dataFolder As String

    Public Sub New(ByVal folder As String)
        dataFolder = folder
    End Sub

    Public Sub Start()
        Listen(1433, AddressOf Serve)
    End Sub

    ''' <summary>
    ''' Creates the database from the script, batch by batch (split at lines that hold only GO),
    ''' when its file does not exist yet.
    ''' </summary>
    Public Sub CreateDatabase(ByVal database As String, ByVal scriptFile As String)
        If File.Exists(DatabaseFile(database)) Then Return
        Using db As SqliteConnection = Open(database)
            For Each batch As String In Regex.Split(File.ReadAllText(scriptFile), "^[ \t]*GO[ \t]*\r?$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                If batch.Trim.Length > 0 Then Execute(db, batch, New List(Of KeyValuePair(Of String, Object)), False)
            Next
        End Using
    End Sub

    Private Function DatabaseFile(ByVal database As String) As String
        Return Path.Combine(dataFolder, database & ".db")
    End Function

    Private Function Open(ByVal database As String) As SqliteConnection
        Dim db As New SqliteConnection("Data Source=" & DatabaseFile(database))
        db.Open()
        Return db
    End Function

    Private Sub Serve(ByVal client As TcpClient)
        Dim stream As NetworkStream = client.GetStream()
        Dim db As SqliteConnection = Nothing
        Try
            Do
                Dim type As Byte
                Dim message As Byte() = ReadMessage(stream, type)
                If message Is Nothing Then Exit Do
                Select Case type
                    Case &H12 ' PRELOGIN: VERSION, ENCRYPTION 02 (not supported), INSTOPT, THREADID, MARS
                        Send(stream, {&H0, &H0, &H1A, &H0, &H6, &H1, &H0, &H20, &H0, &H1, &H2, &H0, &H21, &H0, &H1,
                                      &H3, &H0, &H22, &H0, &H0, &H4, &H0, &H22, &H0, &H1, &HFF,
                                      &H10, &H0, &HF, &HA0, &H0, &H0, &H2, &H0, &H0})
                    Case &H10 ' LOGIN7: the database is the UCS-2 field whose offset and length stand at 68
                        Dim database As String = Encoding.Unicode.GetString(message, BitConverter.ToUInt16(message, 68), 2 * BitConverter.ToUInt16(message, 70))
                        ' A database name with no file behind it gets a new empty SQLite file
                        ' here, where SQL Server would refuse a login to a database that does not
                        ' exist.
                        db = Open(database)
                        Dim answer As New MemoryStream
                        Dim w As New BinaryWriter(answer)
                        w.Write(New Byte() {&HE3, &H8, &H0, &H7, &H5})
                        w.Write(Collation)
                        w.Write(CByte(0))
                        Dim program As Byte() = Encoding.Unicode.GetBytes("Microsoft SQL Server")
                        w.Write(CByte(&HAD))
                        w.Write(CUShort(10 + program.Length))
                        w.Write(New Byte() {&H1, &H74, &H0, &H0, &H4, CByte(program.Length \ 2)})
                        w.Write(program)
                        w.Write(New Byte() {&H10, &H0, &HF, &HA0})
                        WriteDone(w, &HFD, 0, 0, 0)
                        Send(stream, answer.ToArray)
                    Case &H1 ' SQL batch: the text follows ALL_HEADERS
                        Dim headers As Integer = BitConverter.ToInt32(message, 0)
                        Send(stream, Execute(db, Encoding.Unicode.GetString(message, headers, message.Length - headers), New List(Of KeyValuePair(Of String, Object)), False))
                    Case &H3
                        Send(stream, Rpc(db, message))
                    Case &H6 ' attention
                        Dim answer As New MemoryStream
                        WriteDone(New BinaryWriter(answer), &HFD, &H20, 0, 0)
                        Send(stream, answer.ToArray)
                End Select
            Loop
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        Finally
            If db IsNot Nothing Then db.Dispose()
            client.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the packets of one message; Nothing when the client has gone.
    ''' </summary>
    Private Function ReadMessage(ByVal stream As Stream, ByRef type As Byte) As Byte()
        Dim message As New MemoryStream
        Do
            Dim header As Byte() = ReadExactly(stream, 8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            Dim body As Byte() = ReadExactly(stream, header(2) * 256 + header(3) - 8)
            If body Is Nothing Then Return Nothing
            message.Write(body, 0, body.Length)
            If (header(1) And 1) = 1 Then Return message.ToArray
        Loop
    End Function

    Private Function ReadExactly(ByVal stream As Stream, ByVal count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = stream.Read(buffer, done, count - done)
            If n = 0 Then Return Nothing
            done += n
        End While
        Return buffer
    End Function

    ''' <summary>
    ''' Sends a reply message in packets of at most 4096 bytes.
    ''' </summary>
    Private Sub Send(ByVal stream As Stream, ByVal data As Byte())
        Dim offset As Integer = 0
        Dim packetId As Byte = 1
        Do
            Dim size As Integer = Math.Min(4088, data.Length - offset)
            Dim last As Boolean = offset + size = data.Length
            Dim packet(size + 7) As Byte
            packet(0) = &H4
            packet(1) = If(last, CByte(1), CByte(0))
            packet(2) = CByte((size + 8) >> 8)
            packet(3) = CByte((size + 8) And &HFF)
            packet(6) = packetId
            Array.Copy(data, offset, packet, 8, size)
            stream.Write(packet, 0, packet.Length)
            offset += size
            packetId = CByte((packetId + 1) And &HFF)
            If last Then Exit Do
        Loop
    End Sub

    ''' <summary>
    ''' An RPC: sp_executesql (by number 10 or by name) runs its first parameter with the named
    ''' ones; any other name calls a kept procedure.
    ''' </summary>
    Private Function Rpc(ByVal db As SqliteConnection, ByVal message As Byte()) As Byte()
        Dim r As New BinaryReader(New MemoryStream(message))
        r.ReadBytes(r.ReadInt32() - 4)
        Dim nameLength As Integer = r.ReadUInt16()
        Dim procedure As String = "sp_executesql"
        If nameLength = &HFFFF Then
            r.ReadUInt16()
        Else
            procedure = Encoding.Unicode.GetString(r.ReadBytes(2 * nameLength))
        End If
        r.ReadUInt16()
        Dim parameters As New List(Of KeyValuePair(Of String, Object))
        While r.BaseStream.Position < r.BaseStream.Length
            Dim name As String = Encoding.Unicode.GetString(r.ReadBytes(2 * r.ReadByte()))
            r.ReadByte()
            parameters.Add(New KeyValuePair(Of String, Object)(name, ReadValue(r)))
        End While
        If procedure.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            ' The declaration list in the second parameter is skipped, so declared types play no
            ' part and each value reaches SQLite with the type it was read with, where SQL Server
            ' checks the values against that declaration.
            Return Execute(db, CStr(parameters(0).Value), parameters.Skip(2).ToList, True)
        End If
        Dim body As String = Nothing
        Try
            Using command As New SqliteCommand("select body from procedures where name = @name", db)
                command.Parameters.AddWithValue("@name", procedure.ToLowerInvariant)
                body = TryCast(command.ExecuteScalar(), String)
            End Using
        Catch ex As SqliteException
        End Try
        If body Is Nothing Then Return ErrorAnswer("Could not find stored procedure '" & procedure & "'.", True)
        Return Execute(db, body, parameters, True)
    End Function

    Private Function ReadValue(ByVal r As BinaryReader) As Object
        Dim type As Byte = r.ReadByte()
        Select Case type
            Case &HE7 ' NVARCHAR, PLP above 4000 characters
                Dim maxLength As Integer = r.ReadUInt16()
                r.ReadBytes(5)
                If maxLength = &HFFFF Then
                    If r.ReadUInt64() = UInt64.MaxValue Then Return DBNull.Value
                    Dim text As New MemoryStream
                    Do
                        Dim chunk As Integer = r.ReadInt32()
                        If chunk = 0 Then Exit Do
                        text.Write(r.ReadBytes(chunk), 0, chunk)
                    Loop
                    Return Encoding.Unicode.GetString(text.ToArray)
                End If
                Dim length As Integer = r.ReadUInt16()
                If length = &HFFFF Then Return DBNull.Value
                Return Encoding.Unicode.GetString(r.ReadBytes(length))
            Case &H26 ' INTN
                r.ReadByte()
                Select Case r.ReadByte()
                    Case 1 : Return CInt(r.ReadByte())
                    Case 2 : Return CInt(r.ReadInt16())
                    Case 4 : Return r.ReadInt32()
                    Case 8 : Return r.ReadInt64()
                    Case Else : Return DBNull.Value
                End Select
            Case &H6C, &H6A ' NUMERICN, DECIMALN
                r.ReadBytes(2)
                Dim scale As Integer = r.ReadByte()
                Dim length As Integer = r.ReadByte()
                If length = 0 Then Return DBNull.Value
                Dim positive As Boolean = r.ReadByte() = 1
                Dim digits As Byte() = r.ReadBytes(length - 1)
                Dim value As Decimal = 0
                For i As Integer = digits.Length - 1 To 0 Step -1
                    value = value * 256 + digits(i)
                Next
                For i As Integer = 1 To scale
                    value /= 10
                Next
                Return If(positive, value, -value)
            Case &H6F ' DATETIMN: days since 1900-01-01 and 1/300 s since midnight
                r.ReadByte()
                If r.ReadByte() = 0 Then Return DBNull.Value
                Dim days As Integer = r.ReadInt32()
                Return New DateTime(1900, 1, 1).AddDays(days).AddMilliseconds(r.ReadUInt32() * 10.0 / 3)
            Case Else
                ' Where SQL Server accepts any parameter type, a type not listed here ends the
                ' whole connection, because the exception reaches the catch in Serve.
                Throw New NotSupportedException("TDS type " & type)
        End Select
    End Function

    ''' <summary>
    ''' Runs the statements and answers with their rows, the rows-affected count, or an error.
    ''' CREATE PROCEDURE is kept instead of run.
    ''' </summary>
    Private Function Execute(ByVal db As SqliteConnection, ByVal sql As String, ByVal parameters As List(Of KeyValuePair(Of String, Object)), ByVal rpc As Boolean) As Byte()
        Dim answer As New MemoryStream
        Dim w As New BinaryWriter(answer)
        Dim affected As Integer = 0
        Dim isSelect As Boolean = False
        Try
            Dim procedure As Match = Regex.Match(sql, "\bCREATE\s+PROC(?:EDURE)?\s+(?:\[?dbo\]?\.)?\[?(\w+)\]?.*?\bAS\b\s*(.*)$", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            If procedure.Success Then
                Dim body As String = Regex.Replace(procedure.Groups(2).Value, "^BEGIN\b(.*)\bEND\s*;?\s*$", "$1", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
                ' Unlike SQL Server, the procedure is neither parsed nor checked: its parameter
                ' list is dropped and only the body text is stored, to be run later with whatever
                ' parameters the call names.
                sql = "create table if not exists procedures (name text primary key, body text); insert or replace into procedures values (@name, @body);"
                parameters = New List(Of KeyValuePair(Of String, Object)) From {
                    New KeyValuePair(Of String, Object)("@name", procedure.Groups(1).Value.ToLowerInvariant),
                    New KeyValuePair(Of String, Object)("@body", body)}
            End If
            Using command As New SqliteCommand(sql, db)
                For Each parameter As KeyValuePair(Of String, Object) In parameters
                    command.Parameters.AddWithValue(parameter.Key, parameter.Value)
                Next
                Using reader As SqliteDataReader = command.ExecuteReader()
                    Do
                        If reader.FieldCount > 0 Then
                            WriteRows(w, reader, If(rpc, CByte(&HFF), CByte(&HFD)))
                            isSelect = True
                        End If
                    Loop While reader.NextResult()
                    affected = Math.Max(reader.RecordsAffected, 0)
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return ErrorAnswer(ex.Message, rpc)
        End Try
        If rpc Then
            WriteDone(w, &HFE, &H10, &HE0, affected)
        Else
            WriteDone(w, &HFD, &H10, If(isSelect And affected = 0, &HC1, &HC5), affected)
        End If
        Return answer.ToArray
    End Function

    ''' <summary>
    ''' One result set, every column as NVARCHAR(4000), ended by a DONE (or DONEINPROC) with more
    ''' results to follow.
    ''' </summary>
    Private Sub WriteRows(ByVal w As BinaryWriter, ByVal reader As SqliteDataReader, ByVal doneToken As Byte)
        w.Write(CByte(&H81))
        w.Write(CUShort(reader.FieldCount))
        For i As Integer = 0 To reader.FieldCount - 1
            w.Write(New Byte() {0, 0, 0, 0, &H9, &H0, &HE7, &H40, &H1F})
            w.Write(Collation)
            w.Write(CByte(reader.GetName(i).Length))
            w.Write(Encoding.Unicode.GetBytes(reader.GetName(i)))
        Next
        Dim rows As Integer = 0
        While reader.Read()
            w.Write(CByte(&HD1))
            For i As Integer = 0 To reader.FieldCount - 1
                Dim value As Object
                Try
                    value = reader.GetValue(i)
                Catch ex As FormatException
                    value = reader.GetString(i)
                End Try
                If IsDBNull(value) Then
                    w.Write(CUShort(&HFFFF))
                Else
                    Dim text As String
                    If TypeOf value Is DateTime Then
                        text = CDate(value).ToString("yyyy-MM-dd HH:mm:ss")
                    ElseIf TypeOf value Is IFormattable Then
                        text = CType(value, IFormattable).ToString(Nothing, Globalization.CultureInfo.InvariantCulture)
                    Else
                        text = value.ToString
                    End If
                    w.Write(CUShort(2 * text.Length))
                    w.Write(Encoding.Unicode.GetBytes(text))
                End If
            Next
            rows += 1
        End While
        WriteDone(w, doneToken, &H11, &HC1, rows)
    End Sub

    ''' <summary>
    ''' An ERROR token of class 16, so that the client raises SqlException with the message.
    ''' </summary>
    Private Function ErrorAnswer(ByVal message As String, ByVal rpc As Boolean) As Byte()
        Dim token As New MemoryStream
        Dim t As New BinaryWriter(token)
        ' Every error carries number 50000 and state 1 with SQLite's own message, not the number
        ' and text SQL Server would give.
        t.Write(50000)
        t.Write(New Byte() {1, 16})
        t.Write(CUShort(message.Length))
        t.Write(Encoding.Unicode.GetBytes(message))
        t.Write(New Byte() {0, 0})
        t.Write(1)
        Dim answer As New MemoryStream
        Dim w As New BinaryWriter(answer)
        w.Write(CByte(&HAA))
        w.Write(CUShort(token.Length))
        w.Write(token.ToArray)
        WriteDone(w, If(rpc, CByte(&HFE), CByte(&HFD)), &H2, If(rpc, &HE0, &HC5), 0)
        Return answer.ToArray
    End Function

    Private Sub WriteDone(ByVal w As BinaryWriter, ByVal token As Byte, ByVal status As UShort, ByVal command As UShort, ByVal rows As Long)
        w.Write(token)
        w.Write(status)
        w.Write(command)
        w.Write(rows)
    End Sub

End Class
