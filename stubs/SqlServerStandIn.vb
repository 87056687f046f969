' Stand-in for the plant's SQL Server (M1_PRODUCTION), for runs and tests on a machine without one.
' It speaks the part of the TDS protocol that System.Data.SqlClient uses (PRELOGIN without
' encryption, LOGIN7, parameterised commands sent as sp_executesql RPCs) on 127.0.0.1, and runs
' each statement on an in-memory SQLite database built from the SQL files it is given.
' Usage: SqlServerStandIn.exe PORT FILE.sql [FILE.sql ...]
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Mono.Data.Sqlite

Public Module SqlServerStandIn

    ' LCID 1033 with sort order 52, SQL_Latin1_General_CP1_CI_AS.
    Private ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Sub Main(args As String())
        Start(CInt(args(0)), args.Skip(1).ToArray())
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ' Builds the database from the SQL files and serves clients until the listener is stopped.
    Public Function Start(port As Integer, ParamArray sqlFiles As String()) As TcpListener
        Dim db As New SqliteConnection("Data Source=:memory:")
        db.Open()
        For Each sqlFile In sqlFiles
            Using command As New SqliteCommand(File.ReadAllText(sqlFile), db)
                command.ExecuteNonQuery()
            End Using
        Next
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim acceptThread As New Thread(
            Sub()
                Try
                    Do
                        Dim client = listener.AcceptTcpClient()
                        Dim clientThread As New Thread(Sub() Serve(client, db))
                        clientThread.IsBackground = True
                        clientThread.Start()
                    Loop
                Catch ex As SocketException
                    ' The listener was stopped.
                End Try
            End Sub)
        acceptThread.IsBackground = True
        acceptThread.Start()
        Return listener
    End Function

    Private Sub Serve(client As TcpClient, db As SqliteConnection)
        Using client
            Dim stream = client.GetStream()
            Dim reader As New BinaryReader(stream)
            Try
                Do
                    ' A message is one or more packets, each with an 8-byte header; the last has status bit 1.
                    Dim message As New MemoryStream()
                    Dim header As Byte()
                    Do
                        header = reader.ReadBytes(8)
                        If header.Length < 8 Then Return
                        Dim body = reader.ReadBytes(header(2) * 256 + header(3) - 8)
                        message.Write(body, 0, body.Length)
                    Loop Until (header(1) And 1) = 1
                    Select Case header(0)
                        Case &H12 ' PRELOGIN: version 15.0.2000, encryption not supported
                            Send(stream, New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 15, 0, 7, &HD0, 0, 0, 2})
                        Case &H10 ' LOGIN7: any user and password is accepted
                            Send(stream, LoginReply())
                        Case 3 ' RPC
                            Send(stream, Execute(message.ToArray(), db))
                    End Select
                Loop
            Catch ex As IOException
                ' The client went away.
            End Try
        End Using
    End Sub

    Private Sub Send(stream As Stream, data As Byte())
        Dim offset = 0
        Do
            Dim size = Math.Min(4088, data.Length - offset)
            Dim status = If(offset + size = data.Length, 1, 0)
            stream.Write(New Byte() {4, status, (size + 8) >> 8, (size + 8) And 255, 0, 0, 1, 0}, 0, 8)
            stream.Write(data, offset, size)
            offset += size
        Loop Until offset = data.Length
    End Sub

    Private Function LoginReply() As Byte()
        Dim output As New MemoryStream()
        Dim writer As New BinaryWriter(output)
        ' ENVCHANGE: database, then SQL collation
        writer.Write(CByte(&HE3)) : writer.Write(CShort(3 + 2 * "M1_PRODUCTION".Length))
        writer.Write(CByte(1)) : WriteBVarChar(writer, "M1_PRODUCTION") : writer.Write(CByte(0))
        writer.Write(CByte(&HE3)) : writer.Write(CShort(8))
        writer.Write(CByte(7)) : writer.Write(CByte(5)) : writer.Write(Collation) : writer.Write(CByte(0))
        ' LOGINACK: T-SQL interface, TDS 7.4, program name and version
        writer.Write(CByte(&HAD)) : writer.Write(CShort(10 + 2 * "SqlServerStandIn".Length))
        writer.Write(New Byte() {1, &H74, 0, 0, 4})
        WriteBVarChar(writer, "SqlServerStandIn")
        writer.Write(New Byte() {15, 0, 0, 0})
        WriteDone(writer, 0, 0)
        Return output.ToArray()
    End Function

    ' Runs an sp_executesql RPC: the statement, the parameter declarations, then each parameter.
    Private Function Execute(message As Byte(), db As SqliteConnection) As Byte()
        Dim request As New BinaryReader(New MemoryStream(message))
        request.ReadBytes(request.ReadInt32() - 4) ' ALL_HEADERS
        request.ReadBytes(6) ' procedure id and option flags
        Dim values As New List(Of KeyValuePair(Of String, Object))
        While request.BaseStream.Position < message.Length
            Dim name = Encoding.Unicode.GetString(request.ReadBytes(request.ReadByte() * 2))
            request.ReadByte() ' status flags
            Dim value As Object = DBNull.Value
            Select Case request.ReadByte()
                Case &HE7 ' NVARCHAR: maximum length, collation, then the length and UTF-16 text
                    request.ReadBytes(7)
                    Dim length = request.ReadUInt16()
                    If length <> &HFFFF Then value = Encoding.Unicode.GetString(request.ReadBytes(length))
                Case &H6F ' DATETIMN: days since 1900 and three-hundredths of a second
                    request.ReadByte()
                    If request.ReadByte() = 8 Then
                        Dim time = New DateTime(1900, 1, 1).AddDays(request.ReadInt32()).AddMilliseconds(Math.Round(request.ReadInt32() * 10 / 3))
                        ' SQLite compares dates as ISO text: a midnight value is written as a bare
                        ' date, so that a date equals it and sorts before any later time of that day.
                        value = time.ToString(If(time.TimeOfDay = TimeSpan.Zero, "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss.fff"))
                    End If
                Case &H26 ' INTN
                    request.ReadByte()
                    If request.ReadByte() = 4 Then value = request.ReadInt32()
                Case Else
                    Throw New IOException("Unsupported parameter type")
            End Select
            values.Add(New KeyValuePair(Of String, Object)(name, value))
        End While

        Dim output As New MemoryStream()
        Dim writer As New BinaryWriter(output)
        Try
            Dim sql = Regex.Replace(CStr(values(0).Value).Replace("[M1_PRODUCTION].[dbo].", ""), "CONVERT\(DATE,\s*", "date(", RegexOptions.IgnoreCase)
            Dim rows As New List(Of Object())
            SyncLock db
                Using command As New SqliteCommand(sql, db)
                    For Each parameter In values.Skip(2)
                        command.Parameters.AddWithValue(parameter.Key, parameter.Value)
                    Next
                    Using reader = command.ExecuteReader()
                        While reader.Read()
                            Dim row(reader.FieldCount - 1) As Object
                            reader.GetValues(row)
                            rows.Add(row)
                        End While
                        If reader.FieldCount > 0 Then WriteRows(writer, reader, rows)
                        WriteDone(writer, &H10, If(reader.FieldCount > 0, rows.Count, reader.RecordsAffected))
                    End Using
                End Using
            End SyncLock
        Catch ex As SqliteException
            output.SetLength(0)
            ' ERROR: number, state, class 16, message, server name, procedure name, line number
            Dim text = Encoding.Unicode.GetBytes(ex.Message)
            writer.Write(CByte(&HAA)) : writer.Write(CShort(14 + text.Length))
            writer.Write(50000) : writer.Write(CByte(1)) : writer.Write(CByte(16))
            writer.Write(CShort(ex.Message.Length)) : writer.Write(text)
            writer.Write(CShort(0)) : writer.Write(1)
            WriteDone(writer, 2, 0)
        End Try
        Return output.ToArray()
    End Function

    ' Each column is typed by its values, as SQLite keeps no type for computed columns: whole
    ' numbers are INT, ISO dates (the text that SQLite's date() gives) are DATE, the rest NVARCHAR.
    Private Sub WriteRows(writer As BinaryWriter, reader As SqliteDataReader, rows As List(Of Object()))
        Dim types(reader.FieldCount - 1) As Byte
        writer.Write(CByte(&H81)) : writer.Write(CShort(reader.FieldCount))
        For i = 0 To reader.FieldCount - 1
            Dim column = i
            Dim sample = rows.Select(Function(row) row(column)).FirstOrDefault(Function(value) Not IsDBNull(value))
            types(i) = If(TypeOf sample Is String, If(Regex.IsMatch(sample, "^\d{4}-\d\d-\d\d$"), &H28, &HE7), &H26)
            writer.Write(0) : writer.Write(CShort(1)) : writer.Write(types(i)) ' user type, nullable, type
            If types(i) = &H26 Then writer.Write(CByte(4))
            If types(i) = &HE7 Then writer.Write(CShort(8000)) : writer.Write(Collation)
            WriteBVarChar(writer, reader.GetName(i))
        Next
        For Each row In rows
            writer.Write(CByte(&HD1))
            For i = 0 To row.Length - 1
                If IsDBNull(row(i)) Then
                    If types(i) = &HE7 Then writer.Write(CShort(-1)) Else writer.Write(CByte(0))
                ElseIf types(i) = &H26 Then
                    writer.Write(CByte(4)) : writer.Write(Convert.ToInt32(row(i)))
                ElseIf types(i) = &H28 Then ' days since 0001-01-01, in three bytes
                    Dim days = CInt(DateTime.Parse(row(i)).Ticks \ TimeSpan.TicksPerDay)
                    writer.Write(CByte(3)) : writer.Write(BitConverter.GetBytes(days), 0, 3)
                Else
                    Dim text = Encoding.Unicode.GetBytes(row(i).ToString())
                    writer.Write(CShort(text.Length)) : writer.Write(text)
                End If
            Next
        Next
    End Sub

    Private Sub WriteBVarChar(writer As BinaryWriter, text As String)
        writer.Write(CByte(text.Length))
        writer.Write(Encoding.Unicode.GetBytes(text))
    End Sub

    Private Sub WriteDone(writer As BinaryWriter, status As Short, count As Long)
        writer.Write(CByte(&HFD)) : writer.Write(status) : writer.Write(CShort(0)) : writer.Write(count)
    End Sub

End Module
