' Stand-in for SQL Server, which no registry serves: a small TDS server on port 1433 of the loopback
' address that runs each SQL batch on a SQLite database, made on first start from
' src/NorvivexVas.sql and SamplePeople.sql. Sign-in is not rebuilt: any login is accepted.
' Usage: SqlServer [database file]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports Microsoft.Data.Sqlite

Module SqlServer
    ' Packet types
    Private Const SQL_BATCH As Byte = 1
    Private Const TABULAR_RESULT As Byte = 4
    Private Const LOGIN7 As Byte = 16
    Private Const PRELOGIN As Byte = 18

    ' Tokens and types
    Private Const COLMETADATA As Byte = &H81
    Private Const ROW_TOKEN As Byte = &HD1
    Private Const DONE_TOKEN As Byte = &HFD
    Private Const ERROR_TOKEN As Byte = &HAA
    Private Const ENVCHANGE As Byte = &HE3
    Private Const LOGINACK As Byte = &HAD
    Private Const INTN As Byte = &H26
    Private Const BITN As Byte = &H68
    Private Const FLTN As Byte = &H6D
    Private Const NVARCHAR As Byte = &HE7

    ' DONE status
    Private Const DONE_FINAL As UShort = 0
    Private Const DONE_MORE As UShort = 1
    Private Const DONE_ERROR As UShort = 2
    Private Const DONE_COUNT As UShort = &H10

    Private ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Sub Main(ByVal args As String())
        Dim dbFile As String = If(args.Length > 0, args(0), "NorvivexVas.db")
        Dim connectionString As String = "Data Source=" & dbFile
        If Not File.Exists(dbFile) Then
            Using db As New SqliteConnection(connectionString)
                db.Open()
                For Each script In {"NorvivexVas.sql", "SamplePeople.sql"}
                    Using cmd As New SqliteCommand(File.ReadAllText(Path.Combine(AppContext.BaseDirectory, script)), db)
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            End Using
        End If

        Dim listener As New TcpListener(IPAddress.Loopback, 1433)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:1433, database " & dbFile)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Task.Run(Sub() Serve(client, connectionString))
        Loop
    End Sub

    Private Sub Serve(ByVal client As TcpClient, ByVal connectionString As String)
        Using stream As NetworkStream = client.GetStream(), db As New SqliteConnection(connectionString)
            db.Open()
            Try
                Do
                    Dim type As Byte
                    Dim message As Byte() = ReadMessage(stream, type)
                    ' Packet types other than these three get no answer here, while SQL Server
                    ' answers an attention packet with a DONE token that acknowledges it.
                    Select Case type
                        Case PRELOGIN
                            Send(stream, PreloginAnswer())
                        Case LOGIN7
                            ' The database name sits at the offset and length (in characters) at 68.
                            Dim database As String = Encoding.Unicode.GetString(message, BitConverter.ToUInt16(message, 68), BitConverter.ToUInt16(message, 70) * 2)
                            ' The requested database name is only echoed back, and every batch
                            ' still runs on the one SQLite file; SQL Server switches to that
                            ' database and fails the login if it does not exist.
                            Send(stream, LoginAnswer(database))
                        Case SQL_BATCH
                            ' ALL_HEADERS comes first; its first 4 bytes give its whole length.
                            Dim headers As Integer = BitConverter.ToInt32(message, 0)
                            Send(stream, RunBatch(db, Encoding.Unicode.GetString(message, headers, message.Length - headers)))
                    End Select
                Loop
            Catch ex As IOException
                ' The client has gone.
            End Try
        End Using
    End Sub

    ''' <summary>Reads packets up to the one marked end of message and returns their joined data.</summary>
    Private Function ReadMessage(ByVal stream As Stream, ByRef type As Byte) As Byte()
        Dim header(7) As Byte
        Dim message As New MemoryStream
        Do
            stream.ReadExactly(header, 0, 8)
            Dim data((header(2) * 256 + header(3)) - 9) As Byte
            stream.ReadExactly(data, 0, data.Length)
            message.Write(data, 0, data.Length)
        Loop Until (header(1) And 1) = 1
        type = header(0)
        Return message.ToArray()
    End Function

    Private Sub Send(ByVal stream As Stream, ByVal data As Byte())
        Dim offset As Integer = 0
        Dim packetId As Byte = 1
        Do
            ' Outgoing packets never exceed 4096 bytes with their header, whatever packet size the
            ' client asked for at login, while SQL Server sends packets of the size agreed at
            ' login.
            Dim size As Integer = Math.Min(4088, data.Length - offset)
            Dim last As Boolean = offset + size = data.Length
            stream.Write({TABULAR_RESULT, CByte(If(last, 1, 0)), CByte((size + 8) >> 8), CByte((size + 8) And 255), 0, 0, packetId, 0}, 0, 8)
            stream.Write(data, offset, size)
            offset += size
            packetId = CByte((packetId + 1) And 255)
        Loop Until offset = data.Length
    End Sub

    Private Function PreloginAnswer() As Byte()
        ' VERSION (6 bytes at offset 11) and ENCRYPTION (1 byte at 17): encryption not supported.
        Return {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 11, 0, 0, 0, 0, 0, 2}
    End Function

    Private Function LoginAnswer(ByVal database As String) As Byte()
        Dim answer As New MemoryStream
        Dim w As New BinaryWriter(answer)
        WriteToken(w, ENVCHANGE, Sub(b)
                                     b.Write(CByte(1))
                                     WriteBVarChar(b, database)
                                     WriteBVarChar(b, "")
                                 End Sub)
        WriteToken(w, LOGINACK, Sub(b)
                                    b.Write(CByte(1))
                                    b.Write(New Byte() {&H74, 0, 0, 4})
                                    WriteBVarChar(b, "SQLite stand-in")
                                    b.Write(New Byte() {11, 0, 0, 0})
                                End Sub)
        WriteDone(w, DONE_FINAL, 0)
        Return answer.ToArray()
    End Function

    ''' <summary>Runs the batch on SQLite and answers each result with its columns, rows and count.</summary>
    Private Function RunBatch(ByVal db As SqliteConnection, ByVal sql As String) As Byte()
        Dim answer As New MemoryStream
        Dim w As New BinaryWriter(answer)
        Try
            Using cmd As New SqliteCommand(sql, db), reader As SqliteDataReader = cmd.ExecuteReader()
                Dim more As Boolean
                Do
                    Dim count As Long = reader.RecordsAffected
                    If reader.FieldCount > 0 Then
                        count = WriteRows(w, reader)
                    End If
                    more = reader.NextResult()
                    WriteDone(w, If(more, DONE_MORE, DONE_FINAL) Or DONE_COUNT, count)
                Loop While more
            End Using
        Catch ex As SqliteException
            WriteToken(w, ERROR_TOKEN, Sub(b)
                                           ' The error number sent is SQLite's error code, not a
                                           ' SQL Server error number, and every failure goes out
                                           ' with state 1 and class 16.
                                           b.Write(ex.SqliteErrorCode)
                                           b.Write(CByte(1))
                                           b.Write(CByte(16))
                                           b.Write(CUShort(ex.Message.Length))
                                           b.Write(Encoding.Unicode.GetBytes(ex.Message))
                                           WriteBVarChar(b, Environment.MachineName)
                                           WriteBVarChar(b, "")
                                           b.Write(1)
                                       End Sub)
            WriteDone(w, DONE_ERROR, 0)
        End Try
        Return answer.ToArray()
    End Function

    Private Function WriteRows(ByVal w As BinaryWriter, ByVal reader As SqliteDataReader) As Long
        Dim types(reader.FieldCount - 1) As Byte
        w.Write(COLMETADATA)
        w.Write(CUShort(reader.FieldCount))
        For i As Integer = 0 To reader.FieldCount - 1
            ' Columns go out only as 8-byte integers, 8-byte floats, bits or nvarchar text; SQL
            ' Server sends dates, decimals, binary and other types in their own TDS forms.
            types(i) = TdsType(reader.GetDataTypeName(i))
            w.Write(0)                  ' user type
            w.Write(CUShort(1))         ' nullable
            w.Write(types(i))
            Select Case types(i)
                Case INTN, FLTN : w.Write(CByte(8))
                Case BITN : w.Write(CByte(1))
                Case Else
                    w.Write(CUShort(8000))
                    w.Write(Collation)
            End Select
            WriteBVarChar(w, reader.GetName(i))
        Next

        Dim count As Long = 0
        Do While reader.Read()
            w.Write(ROW_TOKEN)
            For i As Integer = 0 To reader.FieldCount - 1
                If reader.IsDBNull(i) Then
                    If types(i) = NVARCHAR Then w.Write(UShort.MaxValue) Else w.Write(CByte(0))
                    Continue For
                End If
                Select Case types(i)
                    Case INTN
                        w.Write(CByte(8))
                        w.Write(reader.GetInt64(i))
                    Case FLTN
                        w.Write(CByte(8))
                        w.Write(reader.GetDouble(i))
                    Case BITN
                        w.Write(CByte(1))
                        w.Write(CByte(If(reader.GetInt64(i) <> 0, 1, 0)))
                    Case Else
                        Dim text As Byte() = Encoding.Unicode.GetBytes(reader.GetString(i))
                        w.Write(CUShort(Math.Min(text.Length, 8000)))
                        ' Text longer than 8000 bytes is cut off here, where SQL Server would send
                        ' long nvarchar(max) data whole.
                        w.Write(text, 0, Math.Min(text.Length, 8000))
                End Select
            Next
            count += 1
        Loop
        Return count
    End Function

    ''' <summary>Maps a declared column type to a TDS type by SQLite's affinity rules.</summary>
    Private Function TdsType(ByVal declared As String) As Byte
        declared = declared.ToUpperInvariant()
        If declared.Contains("BIT") Then Return BITN
        If declared.Contains("INT") Then Return INTN
        If declared.Contains("REAL") OrElse declared.Contains("FLOA") OrElse declared.Contains("DOUB") Then Return FLTN
        Return NVARCHAR
    End Function

    Private Sub WriteToken(ByVal w As BinaryWriter, ByVal token As Byte, ByVal writeBody As Action(Of BinaryWriter))
        Dim body As New MemoryStream
        writeBody(New BinaryWriter(body))
        w.Write(token)
        w.Write(CUShort(body.Length))
        w.Write(body.ToArray())
    End Sub

    Private Sub WriteDone(ByVal w As BinaryWriter, ByVal status As UShort, ByVal count As Long)
        w.Write(DONE_TOKEN)
        w.Write(status)
        w.Write(CUShort(&HC1))
        w.Write(count)
    End Sub

    Private Sub WriteBVarChar(ByVal w As BinaryWriter, ByVal text As String)
        w.Write(CByte(text.Length))
        w.Write(Encoding.Unicode.GetBytes(text))
    End Sub
End Module
