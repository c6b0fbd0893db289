' Stand-in for Microsoft SQL Server (none runs here): listens on 127.0.0.1 at the given port and speaks the TDS that
' System.Data.SqlClient sends (PRELOGIN, LOGIN7, SQL batches, RPC sp_executesql with int, bit, nvarchar, datetime and
' NULL parameters). It runs each statement on a SQLite file through Mono.Data.Sqlite, applying the schema when the
' file is new, and answers with result sets, row counts, or an ERROR token that SqlClient raises as a SqlException.
' Usage: mono SqlServer.exe <port> <database file> <schema file>
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Mono.Data.Sqlite

Module SqlServer
    ''' <summary>SQL_Latin1_General_CP1_CI_AS, the collation of the server and its nvarchar columns.</summary>
    Private ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Const NVarChar As Byte = &HE7, IntN As Byte = &H26, BitN As Byte = &H68, DateTimeN As Byte = &H6F
    Private Const Done As Byte = &HFD, DoneProc As Byte = &HFE, DoneInProc As Byte = &HFF
    Private _database As SqliteConnection

    Sub Main(args As String())
        Dim isNew = Not File.Exists(args(1))
        _database = New SqliteConnection("Data Source=" & args(1))
        _database.Open()
        If isNew Then ApplySchema(File.ReadAllText(args(2)))
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Do
            Dim client = listener.AcceptTcpClient()
            Call New Thread(Sub() Serve(client)).Start()
        Loop
    End Sub

    ''' <summary>
    ''' Runs the schema as it is. SQL Server numbers an IDENTITY column itself; SQLite keeps "INT IDENTITY" as the
    ''' column's type name, so a trigger numbers each such column from its largest value.
    ''' </summary>
    Private Sub ApplySchema(schema As String)
        Call New SqliteCommand(schema, _database).ExecuteNonQuery()
        Dim identities As New List(Of String)
        Using reader = New SqliteCommand("SELECT m.name, c.name FROM sqlite_master m, pragma_table_info(m.name) c WHERE m.type = 'table' AND c.type LIKE '%IDENTITY%'", _database).ExecuteReader()
            While reader.Read()
                identities.Add(String.Format("CREATE TRIGGER {0}_{1} AFTER INSERT ON {0} WHEN NEW.{1} IS NULL BEGIN UPDATE {0} SET {1} = (SELECT IFNULL(MAX({1}), 0) + 1 FROM {0}) WHERE rowid = NEW.rowid; END", reader.GetString(0), reader.GetString(1)))
            End While
        End Using
        For Each trigger In identities
            Call New SqliteCommand(trigger, _database).ExecuteNonQuery()
        Next
    End Sub

    Private Sub Serve(client As TcpClient)
        Using client
            Dim stream = client.GetStream()
            Do
                Dim type As Byte
                Dim message = Receive(stream, type)
                If message Is Nothing Then Return
                Select Case type
                    Case &H12 ' PRELOGIN: version 11.0 (at 11, 6 bytes); encryption (at 17, 1 byte) not supported
                        Send(stream, {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 11, 0, 0, 0, 0, 0, 2})
                    Case &H10 ' LOGIN7
                        Send(stream, Login())
                    Case &H1 ' SQL batch: ALL_HEADERS, then the text
                        Dim headers = BitConverter.ToInt32(message, 0)
                        Send(stream, Execute(Encoding.Unicode.GetString(message, headers, message.Length - headers), New List(Of SqliteParameter), Done))
                    Case &H3 ' RPC
                        Send(stream, Rpc(message))
                    Case Else ' attention: acknowledged
                        Dim writer = NewWriter()
                        WriteDone(writer, Done, &H20, 0, 0)
                        Send(stream, ToBytes(writer))
                End Select
            Loop
        End Using
    End Sub

    ''' <summary>A whole message: the payloads of its packets up to the one marked end of message.</summary>
    Private Function Receive(stream As Stream, ByRef type As Byte) As Byte()
        Dim message As New MemoryStream()
        Dim header(7) As Byte
        Do
            If Not ReadFully(stream, header) Then Return Nothing
            type = header(0)
            Dim body(header(2) * 256 + header(3) - 9) As Byte
            If Not ReadFully(stream, body) Then Return Nothing
            message.Write(body, 0, body.Length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Private Function ReadFully(stream As Stream, buffer As Byte()) As Boolean
        Dim offset = 0
        While offset < buffer.Length
            Dim count = stream.Read(buffer, offset, buffer.Length - offset)
            If count = 0 Then Return False
            offset += count
        End While
        Return True
    End Function

    ''' <summary>Sends a reply as tabular result packets of at most 4096 bytes.</summary>
    Private Sub Send(stream As Stream, reply As Byte())
        Dim offset = 0
        Do
            Dim size = Math.Min(4088, reply.Length - offset)
            Dim packet(size + 7) As Byte
            packet(0) = 4
            packet(1) = If(offset + size = reply.Length, 1, 0)
            packet(2) = (size + 8) >> 8
            packet(3) = (size + 8) And 255
            packet(6) = 1
            Array.Copy(reply, offset, packet, 8, size)
            stream.Write(packet, 0, packet.Length)
            offset += size
        Loop Until offset = reply.Length
    End Sub

    ''' <summary>ENVCHANGE (the collation), LOGINACK (TDS 7.4, version 11.0), DONE.</summary>
    Private Function Login() As Byte()
        Dim writer = NewWriter(), name = "SqlServer stand-in"
        writer.Write(CByte(&HE3)) : writer.Write(CShort(8)) : writer.Write(CByte(7)) : writer.Write(CByte(5)) : writer.Write(Collation) : writer.Write(CByte(0))
        writer.Write(CByte(&HAD)) : writer.Write(CShort(10 + name.Length * 2)) : writer.Write(CByte(1)) : writer.Write(New Byte() {&H74, 0, 0, 4})
        WriteBVarChar(writer, name)
        writer.Write(New Byte() {11, 0, 0, 0})
        WriteDone(writer, Done, 0, 0, 0)
        Return ToBytes(writer)
    End Function

    ''' <summary>sp_executesql: its parameters are the statement, the declarations, then the values.</summary>
    Private Function Rpc(message As Byte()) As Byte()
        Dim reader As New BinaryReader(New MemoryStream(message))
        reader.ReadBytes(reader.ReadInt32() - 4)
        Dim nameLength = reader.ReadUInt16()
        reader.ReadBytes(If(nameLength = &HFFFF, 2, nameLength * 2) + 2)
        Dim values As New List(Of SqliteParameter)
        While reader.BaseStream.Position < reader.BaseStream.Length
            Dim name = Encoding.Unicode.GetString(reader.ReadBytes(reader.ReadByte() * 2))
            reader.ReadByte()
            values.Add(New SqliteParameter(name, ReadValue(reader)))
        End While
        Return Execute(values(0).Value, values.Skip(2).ToList(), DoneInProc)
    End Function

    Private Function ReadValue(reader As BinaryReader) As Object
        Dim type = reader.ReadByte()
        If type = NVarChar Then
            Dim maxLength = reader.ReadUInt16()
            reader.ReadBytes(5)
            If maxLength <> &HFFFF Then
                Dim length = reader.ReadUInt16()
                Return If(length = &HFFFF, DBNull.Value, Encoding.Unicode.GetString(reader.ReadBytes(length)))
            End If
            If reader.ReadUInt64() = UInt64.MaxValue Then Return DBNull.Value
            Dim text As New MemoryStream() ' nvarchar(max): chunks up to one of length 0
            Dim chunk = reader.ReadInt32()
            While chunk > 0
                text.Write(reader.ReadBytes(chunk), 0, chunk)
                chunk = reader.ReadInt32()
            End While
            Return Encoding.Unicode.GetString(text.ToArray())
        End If
        reader.ReadByte()
        Dim value = reader.ReadBytes(reader.ReadByte())
        If value.Length = 0 Then Return DBNull.Value
        Select Case type
            Case BitN : Return value(0) <> 0
            Case DateTimeN : Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(value, 0)).AddMilliseconds(BitConverter.ToUInt32(value, 4) / 0.3)
            Case Else : Return If(value.Length = 8, BitConverter.ToInt64(value, 0), BitConverter.ToInt32(value, 0))
        End Select
    End Function

    ''' <summary>Runs the statements; each result set, or the row count, ends with a DONE of the given kind.</summary>
    Private Function Execute(sql As String, parameters As List(Of SqliteParameter), doneToken As Byte) As Byte()
        Dim writer = NewWriter()
        Try
            SyncLock _database
                Using command As New SqliteCommand(sql, _database)
                    command.Parameters.AddRange(parameters.ToArray())
                    Using reader = command.ExecuteReader()
                        If reader.FieldCount = 0 Then WriteDone(writer, doneToken, &H11, 0, reader.RecordsAffected)
                        Do While reader.FieldCount > 0
                            WriteResult(writer, reader, doneToken)
                            If Not reader.NextResult() Then Exit Do
                        Loop
                    End Using
                End Using
            End SyncLock
        Catch ex As Exception
            WriteError(writer, ex.Message)
            WriteDone(writer, doneToken, &H2, 0, 0)
        End Try
        WriteDone(writer, If(doneToken = DoneInProc, DoneProc, Done), 0, 0, 0)
        Return ToBytes(writer)
    End Function

    ''' <summary>COLMETADATA with each column's type from its declared type, a ROW per row, DONE with the count.</summary>
    Private Sub WriteResult(writer As BinaryWriter, reader As SqliteDataReader, doneToken As Byte)
        Dim types(reader.FieldCount - 1) As Byte
        writer.Write(CByte(&H81)) : writer.Write(CShort(reader.FieldCount))
        For column = 0 To reader.FieldCount - 1
            Dim declared = reader.GetDataTypeName(column).ToUpperInvariant()
            types(column) = If(declared.StartsWith("INT"), IntN, If(declared.StartsWith("BIT"), BitN, If(declared.StartsWith("DATETIME"), DateTimeN, NVarChar)))
            writer.Write(0) : writer.Write(CShort(1)) : writer.Write(types(column))
            If types(column) = NVarChar Then
                writer.Write(CShort(8000)) : writer.Write(Collation)
            Else
                writer.Write(CByte(If(types(column) = IntN, 4, If(types(column) = BitN, 1, 8))))
            End If
            WriteBVarChar(writer, reader.GetName(column))
        Next
        Dim rows = 0
        While reader.Read()
            writer.Write(CByte(&HD1))
            For column = 0 To reader.FieldCount - 1
                Dim value = reader.GetValue(column)
                If IsDBNull(value) Then
                    If types(column) = NVarChar Then writer.Write(UShort.MaxValue) Else writer.Write(CByte(0))
                    Continue For
                End If
                Select Case types(column)
                    Case IntN : writer.Write(CByte(4)) : writer.Write(Convert.ToInt32(value))
                    Case BitN : writer.Write(CByte(1)) : writer.Write(Convert.ToBoolean(value))
                    Case DateTimeN
                        Dim time = Convert.ToDateTime(value)
                        writer.Write(CByte(8)) : writer.Write(CInt((time.Date - New DateTime(1900, 1, 1)).TotalDays)) : writer.Write(CUInt(Math.Floor(time.TimeOfDay.TotalMilliseconds * 0.3)))
                    Case Else
                        Dim text = Encoding.Unicode.GetBytes(Convert.ToString(value, CultureInfo.InvariantCulture))
                        writer.Write(CUShort(text.Length)) : writer.Write(text)
                End Select
            Next
            rows += 1
        End While
        WriteDone(writer, doneToken, &H11, &HC1, rows)
    End Sub

    ''' <summary>An ERROR token of severity 16, which SqlClient raises as a SqlException with the message.</summary>
    Private Sub WriteError(writer As BinaryWriter, message As String)
        Dim server = "SqlServer"
        writer.Write(CByte(&HAA)) : writer.Write(CShort(15 + message.Length * 2 + server.Length * 2))
        writer.Write(50000) : writer.Write(CByte(1)) : writer.Write(CByte(16))
        writer.Write(CShort(message.Length)) : writer.Write(Encoding.Unicode.GetBytes(message))
        WriteBVarChar(writer, server) : WriteBVarChar(writer, "") : writer.Write(1)
    End Sub

    ''' <summary>DONE, DONEPROC or DONEINPROC: status (1 more, 2 error, &amp;H10 count valid), command, row count.</summary>
    Private Sub WriteDone(writer As BinaryWriter, token As Byte, status As Short, command As Short, count As Long)
        writer.Write(token) : writer.Write(status) : writer.Write(command) : writer.Write(count)
    End Sub

    Private Sub WriteBVarChar(writer As BinaryWriter, text As String)
        writer.Write(CByte(text.Length)) : writer.Write(Encoding.Unicode.GetBytes(text))
    End Sub

    Private Function NewWriter() As BinaryWriter
        Return New BinaryWriter(New MemoryStream())
    End Function

    Private Function ToBytes(writer As BinaryWriter) As Byte()
        Return CType(writer.BaseStream, MemoryStream).ToArray()
    End Function
End Module
