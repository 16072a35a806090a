' Stand-in for Microsoft SQL Server, which can't be had here. It speaks just enough TDS 7.4 for
' System.Data.SqlClient (PRELOGIN without encryption, LOGIN7, SQL batches and sp_executesql RPC
' calls with nvarchar parameters) and hands the SQL to SQLite: each database is the file
' <name>.db in the data folder. Any user and password are taken.
' Usage: mono SqlServerStandIn.exe DATAFOLDER [PORT]   (port 1433 unless named; listens on 127.0.0.1)
Public Module SqlServerStandIn

    Public Sub Main(ByVal args As String())
        Dim listener As New TcpListener(IPAddress.Loopback, If(args.Length > 1, CInt(args(1)), 1433))
        listener.Start()
        Do
            Dim session As New TdsSession(listener.AcceptTcpClient(), args(0))
            Dim thread As New Threading.Thread(AddressOf session.Run)
            thread.IsBackground = True
            thread.Start()
        Loop
    End Sub

End Module

''' <summary>
''' One client connection: reads each request message and answers it with one reply message.
''' </summary>
Public Class TdsSession

    ' SQL_Latin1_General_CP1_CI_AS, which the client writes into every string parameter.
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly folder As String
    Private ReadOnly reply As New MemoryStream
    Private ReadOnly writer As New BinaryWriter(reply)
    Private db As SqliteConnection
    Private packetSize As Integer = 4096

    Public Sub New(ByVal client As TcpClient, ByVal folder As String)
        Me.client = client
        Me.stream = client.GetStream()
        Me.folder = folder
    End Sub

    Public Sub Run()
        Try
            Dim type As Byte
            Dim body As Byte() = ReadMessage(type)
            While body IsNot Nothing
                Select Case type
                    Case &H12
                        ' PRELOGIN: version 12.0, encryption not supported.
                        writer.Write(New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 12, 0, 0, 0, 0, 0, 2})
                    Case &H10
                        Login(body)
                    Case &H1
                        Dim headers As Integer = BitConverter.ToInt32(body, 0)
                        Execute(Encoding.Unicode.GetString(body, headers, body.Length - headers), New List(Of SqliteParameter))
                    Case &H3
                        Rpc(body)
                End Select
                Send()
                body = ReadMessage(type)
            End While
        Catch ex As IOException
            ' The client went away.
        Finally
            client.Close()
            If db IsNot Nothing Then db.Dispose()
        End Try
    End Sub

    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim body As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadFully(header) Then Return Nothing
            type = header(0)
            Dim data(header(2) * 256 + header(3) - 9) As Byte
            If Not ReadFully(data) Then Return Nothing
            body.Write(data, 0, data.Length)
        Loop Until (header(1) And 1) = 1
        Return body.ToArray()
    End Function

    Private Function ReadFully(ByVal buffer As Byte()) As Boolean
        Dim offset As Integer = 0
        While offset < buffer.Length
            Dim count As Integer = stream.Read(buffer, offset, buffer.Length - offset)
            If count = 0 Then Return False
            offset += count
        End While
        Return True
    End Function

    ''' <summary>
    ''' Sends what was written to the reply as a tabular result, in packets of the negotiated size.
    ''' </summary>
    Private Sub Send()
        Dim data As Byte() = reply.ToArray()
        reply.SetLength(0)
        Dim offset As Integer = 0
        Do
            Dim size As Integer = Math.Min(packetSize - 8, data.Length - offset)
            Dim packet(size + 7) As Byte
            packet(0) = 4
            packet(1) = If(offset + size = data.Length, 1, 0)
            packet(2) = (size + 8) >> 8
            packet(3) = (size + 8) And &HFF
            packet(6) = 1
            Array.Copy(data, offset, packet, 8, size)
            stream.Write(packet, 0, packet.Length)
            offset += size
        Loop Until offset = data.Length
    End Sub

    Private Sub Login(ByVal body As Byte())
        packetSize = BitConverter.ToInt32(body, 8)
        ' ibDatabase and cchDatabase of the LOGIN7 offset table.
        Dim database As String = Encoding.Unicode.GetString(body, BitConverter.ToUInt16(body, 68), BitConverter.ToUInt16(body, 70) * 2)
        db = New SqliteConnection("Data Source=" & Path.Combine(folder, database & ".db"))
        db.Open()

        EnvChange(1, VarChar(database))
        EnvChange(7, New Byte() {5}.Concat(Collation).ToArray())
        EnvChange(4, VarChar(packetSize.ToString()))
        Dim name As Byte() = VarChar("SqlServerStandIn")
        writer.Write(CByte(&HAD))
        writer.Write(CUShort(1 + 4 + name.Length + 4))
        writer.Write(New Byte() {1, &H74, 0, 0, 4})
        writer.Write(name)
        writer.Write(New Byte() {12, 0, 0, 0})
        Done(0, 0)
    End Sub

    ''' <summary>
    ''' sp_executesql: the statement, the parameter declarations, then the parameters by name.
    ''' </summary>
    Private Sub Rpc(ByVal body As Byte())
        Dim reader As New BinaryReader(New MemoryStream(body))
        reader.ReadBytes(reader.ReadInt32() - 4)
        ' A call to any other procedure throws here, which ends the session and closes the
        ' connection without a reply, whereas SQL Server would run the named procedure.
        If reader.ReadUInt16() = &HFFFF Then reader.ReadUInt16() Else Throw New IOException("Only sp_executesql is served")
        reader.ReadUInt16()
        Dim values As New List(Of SqliteParameter)
        While reader.BaseStream.Position < body.Length
            Dim name As String = Encoding.Unicode.GetString(reader.ReadBytes(reader.ReadByte() * 2))
            reader.ReadByte()
            If reader.ReadByte() <> &HE7 Then Throw New IOException("Only nvarchar parameters are served")
            reader.ReadBytes(7)
            Dim length As UShort = reader.ReadUInt16()
            values.Add(New SqliteParameter(name, If(length = &HFFFF, DBNull.Value, Encoding.Unicode.GetString(reader.ReadBytes(length)))))
        End While
        ' The parameter declarations in values(1) are skipped and every value is bound as text,
        ' whereas SQL Server converts each parameter to the type its declaration names.
        Execute(values(0).Value, values.Skip(2).ToList())
    End Sub

    Private Sub Execute(ByVal sql As String, ByVal parameters As List(Of SqliteParameter))
        Try
            Using command As New SqliteCommand(sql, db)
                parameters.ForEach(Sub(p) command.Parameters.Add(p))
                Using reader As SqliteDataReader = command.ExecuteReader()
                    Do
                        If reader.FieldCount > 0 Then ResultSet(reader)
                    Loop While reader.NextResult()
                    Done(If(reader.RecordsAffected >= 0, &H10, 0), Math.Max(reader.RecordsAffected, 0))
                End Using
            End Using
        Catch ex As SqliteException
            reply.SetLength(0)
            Dim text As Byte() = Encoding.Unicode.GetBytes(ex.Message)
            writer.Write(CByte(&HAA))
            writer.Write(CUShort(4 + 1 + 1 + 2 + text.Length + 1 + 1 + 4))
            ' Every failure is reported as error number 50000, severity 16, state 1, with SQLite's
            ' message text, whereas SQL Server sends the number and text of the actual error.
            writer.Write(50000)
            writer.Write(New Byte() {1, 16})
            writer.Write(CUShort(ex.Message.Length))
            writer.Write(text)
            writer.Write(New Byte() {0, 0})
            writer.Write(0)
            Done(2, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Writes COLMETADATA, the rows and DONE. A column that holds text is nvarchar, any other int.
    ''' </summary>
    Private Sub ResultSet(ByVal reader As SqliteDataReader)
        Dim rows As New List(Of Object())
        While reader.Read()
            Dim values(reader.FieldCount - 1) As Object
            reader.GetValues(values)
            rows.Add(values)
        End While
        ' Column types are chosen from the values read, so a column with no rows or only NULLs
        ' goes out as int, whereas SQL Server reports each column's declared type.
        Dim text(reader.FieldCount - 1) As Boolean
        For Each row As Object() In rows
            For i As Integer = 0 To text.Length - 1
                text(i) = text(i) OrElse TypeOf row(i) Is String
            Next
        Next

        writer.Write(CByte(&H81))
        writer.Write(CUShort(text.Length))
        For i As Integer = 0 To text.Length - 1
            writer.Write(0)
            writer.Write(CUShort(1))
            If text(i) Then
                writer.Write(CByte(&HE7))
                writer.Write(CUShort(8000))
                writer.Write(Collation)
            Else
                writer.Write(New Byte() {&H26, 4})
            End If
            writer.Write(VarChar(reader.GetName(i)))
        Next
        For Each row As Object() In rows
            writer.Write(CByte(&HD1))
            For i As Integer = 0 To text.Length - 1
                If text(i) AndAlso row(i) Is DBNull.Value Then
                    writer.Write(UShort.MaxValue)
                ElseIf text(i) Then
                    Dim bytes As Byte() = Encoding.Unicode.GetBytes(CStr(row(i)))
                    writer.Write(CUShort(bytes.Length))
                    writer.Write(bytes)
                ElseIf row(i) Is DBNull.Value Then
                    writer.Write(CByte(0))
                Else
                    writer.Write(CByte(4))
                    writer.Write(CInt(row(i)))
                End If
            Next
        Next
        Done(&H11, rows.Count)
    End Sub

    Private Sub EnvChange(ByVal type As Byte, ByVal value As Byte())
        writer.Write(CByte(&HE3))
        writer.Write(CUShort(value.Length + 2))
        writer.Write(type)
        writer.Write(value)
        writer.Write(CByte(0))
    End Sub

    Private Sub Done(ByVal status As UShort, ByVal count As Long)
        writer.Write(CByte(&HFD))
        writer.Write(status)
        writer.Write(CUShort(0))
        writer.Write(count)
    End Sub

    Private Shared Function VarChar(ByVal value As String) As Byte()
        Return New Byte() {CByte(value.Length)}.Concat(Encoding.Unicode.GetBytes(value)).ToArray()
    End Function

End Class
