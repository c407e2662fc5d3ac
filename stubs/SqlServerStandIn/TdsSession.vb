' Stand-in for Microsoft SQL Server (not available here): one client connection, speaking the
' parts of TDS 7.4 that SqlClient uses for logins, SQL batches and sp_executesql, with the
' database kept in SQLite.
Imports System.Data.SQLite
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions

Friend Class TdsSession

    Private Const PreLogin As Byte = &H12, Login7 As Byte = &H10, SqlBatch As Byte = &H1, Rpc As Byte = &H3
    Private Const DoneFinal As Short = 0, DoneMore As Short = 1, DoneError As Short = 2, DoneCount As Short = &H10
    Private Const SelectCommand As Short = &HC1
    ''' <summary>Latin1_General_CI_AS, the collation of every NVARCHAR sent.</summary>
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly folder As String
    Private database As SQLiteConnection
    Private packetSize As Integer = 4096

    Public Sub New(client As TcpClient, folder As String)
        Me.client = client
        Me.stream = client.GetStream()
        Me.folder = folder
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte
                Dim message = ReadMessage(type)
                If message Is Nothing Then Exit Do
                ' Only prelogin, login, SQL batch and RPC messages get an answer. Any other type
                ' is read and dropped, such as the attention a client sends to cancel a query,
                ' whereas SQL Server answers an attention with a DONE token.
                Select Case type
                    Case PreLogin
                        Send(PreLoginAnswer())
                    Case Login7
                        Send(Login(message))
                    Case SqlBatch
                        Dim start = SkipHeaders(message)
                        Send(Execute(Encoding.Unicode.GetString(message, start, message.Length - start), New Dictionary(Of String, Object), False))
                    Case Rpc
                        Send(ExecuteSql(message))
                End Select
            Loop
        Catch ex As IOException
            ' The client went away.
        Finally
            If database IsNot Nothing Then database.Dispose()
            client.Close()
        End Try
    End Sub

    ''' <summary>Reads the packets of one message up to the one marked last; Nothing at the end.</summary>
    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim message As New MemoryStream
        Do
            Dim header = ReadExactly(8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            Dim length = header(2) * 256 + header(3) - 8
            message.Write(ReadExactly(length), 0, length)
            If (header(1) And 1) = 1 Then Return message.ToArray()
        Loop
    End Function

    Private Function ReadExactly(count As Integer) As Byte()
        Dim data(count - 1) As Byte
        Dim done = 0
        While done < count
            Dim n = stream.Read(data, done, count - done)
            If n = 0 Then Return Nothing
            done += n
        End While
        Return data
    End Function

    ''' <summary>Sends a tabular result, split into packets of the agreed size.</summary>
    Private Sub Send(tokens As MemoryStream)
        Dim data = tokens.ToArray()
        Dim offset = 0, packetId = 1
        Do
            Dim size = Math.Min(packetSize - 8, data.Length - offset)
            Dim last = offset + size >= data.Length
            Dim header As Byte() = {4, If(last, CByte(1), CByte(0)), CByte((size + 8) >> 8), CByte((size + 8) And &HFF), 0, 0, CByte(packetId And &HFF), 0}
            stream.Write(header, 0, 8)
            stream.Write(data, offset, size)
            offset += size
            packetId += 1
            If last Then Exit Do
        Loop
    End Sub

    ''' <summary>Version 15.0.2000, no encryption, the instance accepted, no MARS.</summary>
    Private Shared Function PreLoginAnswer() As MemoryStream
        Dim answer As New MemoryStream
        Dim options = {New Byte() {0, 15, 0, 7, &HD0, 0, 0}, New Byte() {1, 2}, New Byte() {2, 0}, New Byte() {4, 0}}
        Dim offset = options.Length * 5 + 1
        For Each opt In options
            answer.Write({opt(0), CByte(offset >> 8), CByte(offset And &HFF), 0, CByte(opt.Length - 1)}, 0, 5)
            offset += opt.Length - 1
        Next
        answer.WriteByte(&HFF)
        For Each opt In options
            answer.Write(opt, 1, opt.Length - 1)
        Next
        Return answer
    End Function

    ''' <summary>
    ''' Opens the database named in the login (a SQLite file of the data folder, made when new) and
    ''' acknowledges it. User and password are not checked.
    ''' </summary>
    Private Function Login(message As Byte()) As MemoryStream
        Dim requestedSize = BitConverter.ToInt32(message, 8)
        Dim name = Encoding.Unicode.GetString(message, BitConverter.ToUInt16(message, 68), BitConverter.ToUInt16(message, 70) * 2)
        If name = "" Then name = "master"
        ' A database name with no file here becomes a new, empty SQLite database, whereas SQL
        ' Server refuses a login to a database that does not exist.
        database = New SQLiteConnection("Data Source=" & Path.Combine(folder, name & ".db"))
        database.Open()

        Dim answer As New MemoryStream
        Dim w As New BinaryWriter(answer)
        EnvChange(w, 1, Text(name), Text("master"))
        EnvChange(w, 7, {CByte(Collation.Length)}.Concat(Collation).ToArray(), {0})
        EnvChange(w, 4, Text(requestedSize.ToString(CultureInfo.InvariantCulture)), Text("4096"))
        Dim serverName = Text("Microsoft SQL Server")
        w.Write(CByte(&HAD))
        w.Write(CShort(1 + 4 + serverName.Length + 4))
        w.Write(CByte(1))
        w.Write(New Byte() {&H74, 0, 0, 4})
        w.Write(serverName)
        w.Write(New Byte() {15, 0, 7, &HD0})
        Done(w, &HFD, DoneFinal, 0, 0)
        packetSize = requestedSize
        Return answer
    End Function

    Private Shared Sub EnvChange(w As BinaryWriter, type As Byte, newValue As Byte(), oldValue As Byte())
        w.Write(CByte(&HE3))
        w.Write(CShort(1 + newValue.Length + oldValue.Length))
        w.Write(type)
        w.Write(newValue)
        w.Write(oldValue)
    End Sub

    ''' <summary>B_VARCHAR: a length in characters, then UCS-2.</summary>
    Private Shared Function Text(value As String) As Byte()
        Return {CByte(value.Length)}.Concat(Encoding.Unicode.GetBytes(value)).ToArray()
    End Function

    Private Shared Sub Done(w As BinaryWriter, token As Byte, status As Short, command As Short, count As Long)
        w.Write(token)
        w.Write(status)
        w.Write(command)
        w.Write(count)
    End Sub

    ''' <summary>Batches and RPCs start with ALL_HEADERS, which carry its own length.</summary>
    Private Shared Function SkipHeaders(message As Byte()) As Integer
        Return BitConverter.ToInt32(message, 0)
    End Function

    ''' <summary>
    ''' An RPC of sp_executesql: the statement, the parameter declarations, then the parameters.
    ''' </summary>
    Private Function ExecuteSql(message As Byte()) As MemoryStream
        Dim r As New BinaryReader(New MemoryStream(message))
        r.BaseStream.Position = SkipHeaders(message)
        If r.ReadUInt16() = &HFFFF Then r.ReadUInt16()
        r.ReadUInt16()
        Dim values As New List(Of KeyValuePair(Of String, Object))
        While r.BaseStream.Position < r.BaseStream.Length
            Dim name = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
            r.ReadByte()
            values.Add(New KeyValuePair(Of String, Object)(name, ReadValue(r)))
        End While
        ' Every RPC runs as sp_executesql, whatever procedure it names. The first parameter is the
        ' statement, the second (the declarations) is dropped, and the rest bind by name. SQL
        ' Server would run the procedure that is named.
        Return Execute(CStr(values(0).Value), values.Skip(2).ToDictionary(Function(p) p.Key, Function(p) p.Value), True)
    End Function

    ''' <summary>The parameter types that SqlClient sends for strings, integers and booleans.</summary>
    Private Shared Function ReadValue(r As BinaryReader) As Object
        Dim type = r.ReadByte()
        Select Case type
            Case &HE7, &HEF
                r.ReadUInt16()
                r.ReadBytes(5)
                Dim length = r.ReadUInt16()
                If length = &HFFFF Then Return DBNull.Value
                Return Encoding.Unicode.GetString(r.ReadBytes(length))
            Case &H26, &H68
                r.ReadByte()
                Dim data = r.ReadBytes(r.ReadByte())
                If data.Length = 0 Then Return DBNull.Value
                If type = &H68 Then Return data(0) <> 0
                Select Case data.Length
                    Case 1 : Return CInt(data(0))
                    Case 2 : Return CInt(BitConverter.ToInt16(data, 0))
                    Case 4 : Return BitConverter.ToInt32(data, 0)
                    Case Else : Return BitConverter.ToInt64(data, 0)
                End Select
            Case Else
                Throw New NotSupportedException("TDS parameter type " & type)
        End Select
    End Function

    ''' <summary>
    ''' T-SQL to SQLite: three- and two-part names lose their database and schema, an NVARCHAR
    ''' column compares without regard to case as the announced collation Latin1_General_CI_AS
    ''' does, and an IDENTITY key becomes SQLite's own row id.
    ''' </summary>
    Private Shared Function Translate(sql As String) As String
        sql = Regex.Replace(sql, "(\[?\w+\]?\.)?\[?\bdbo\]?\.", "", RegexOptions.IgnoreCase)
        ' SQLite's NOCASE folds only ASCII letters, so umlauts and other non-ASCII letters still
        ' compare by case here, unlike Latin1_General_CI_AS.
        sql = Regex.Replace(sql, "\bNVARCHAR\s*\(\s*\w+\s*\)", "$0 COLLATE NOCASE", RegexOptions.IgnoreCase)
        Return Regex.Replace(sql, "\bINT\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)(\s+NOT\s+NULL)?\s+PRIMARY\s+KEY", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Runs the SQL and answers with each result set (COLMETADATA, ROW, DONE), the rows changed,
    ''' or an ERROR token.
    ''' </summary>
    Private Function Execute(sql As String, parameters As Dictionary(Of String, Object), isRpc As Boolean) As MemoryStream
        Dim answer As New MemoryStream
        Dim w As New BinaryWriter(answer)
        Dim doneToken As Byte = If(isRpc, CByte(&HFF), CByte(&HFD))
        Try
            Using command As New SQLiteCommand(Translate(sql), database)
                For Each p In parameters
                    command.Parameters.AddWithValue(p.Key, p.Value)
                Next
                Using reader = command.ExecuteReader()
                    ' The DONE of a result set waits until it is known whether more follow.
                    Dim pending As Long = -1
                    Do
                        If reader.FieldCount > 0 Then
                            If pending >= 0 Then Done(w, doneToken, DoneMore Or DoneCount, SelectCommand, pending)
                            pending = WriteResult(w, reader)
                        End If
                    Loop While reader.NextResult()
                    Dim rows = If(pending >= 0, pending, reader.RecordsAffected)
                    Done(w, doneToken, If(rows >= 0, DoneCount, DoneFinal) Or If(isRpc, DoneMore, DoneFinal),
                         If(pending >= 0, SelectCommand, 0S), Math.Max(rows, 0))
                End Using
            End Using
        Catch ex As SQLiteException
            answer.SetLength(0)
            Dim message = Encoding.Unicode.GetBytes(ex.Message)
            Dim server = Text("POSTSTREAM")
            w.Write(CByte(&HAA))
            w.Write(CShort(4 + 1 + 1 + 2 + message.Length + server.Length + 1 + 4))
            ' Every failure goes out as error 50000, state 1, severity 16, with SQLite's message,
            ' whereas SQL Server sends the number of the specific error.
            w.Write(50000)
            w.Write(CByte(1))
            w.Write(CByte(16))
            w.Write(CShort(message.Length \ 2))
            w.Write(message)
            w.Write(server)
            w.Write(CByte(0))
            w.Write(1)
            Done(w, doneToken, DoneError Or If(isRpc, DoneMore, DoneFinal), 0, 0)
        End Try
        If isRpc Then
            w.Write(CByte(&H79))
            w.Write(0)
            Done(w, &HFE, DoneFinal, 0, 0)
        End If
        Return answer
    End Function

    ''' <summary>
    ''' COLMETADATA and ROWs of one result set; returns the number of rows. Columns are INT, BIGINT,
    ''' BIT or NVARCHAR, by the declared type or else by the values.
    ''' </summary>
    Private Shared Function WriteResult(w As BinaryWriter, reader As SQLiteDataReader) As Long
        Dim rows As New List(Of Object())
        While reader.Read()
            Dim values(reader.FieldCount - 1) As Object
            reader.GetValues(values)
            rows.Add(values)
        End While

        w.Write(CByte(&H81))
        w.Write(CShort(reader.FieldCount))
        Dim kinds(reader.FieldCount - 1) As Byte
        For i = 0 To reader.FieldCount - 1
            Dim declared = reader.GetDataTypeName(i).ToUpperInvariant()
            Dim sample = rows.Select(Function(row) row(i)).FirstOrDefault(Function(v) Not IsDBNull(v))
            If declared.Contains("BIT") OrElse TypeOf sample Is Boolean Then
                kinds(i) = 1
            ElseIf declared.Contains("INT") OrElse TypeOf sample Is Long OrElse TypeOf sample Is Integer Then
                kinds(i) = If(rows.Any(Function(row) Not IsDBNull(row(i)) AndAlso Math.Abs(Convert.ToInt64(row(i))) > Integer.MaxValue), CByte(8), CByte(4))
            End If
            w.Write(0)
            w.Write(CShort(1))
            If kinds(i) = 0 Then
                w.Write(CByte(&HE7))
                w.Write(CShort(8000))
                w.Write(Collation)
            Else
                w.Write(If(kinds(i) = 1, CByte(&H68), CByte(&H26)))
                w.Write(kinds(i))
            End If
            w.Write(Text(reader.GetName(i)))
        Next

        For Each row In rows
            w.Write(CByte(&HD1))
            For i = 0 To row.Length - 1
                Dim value = row(i)
                If kinds(i) = 0 Then
                    If IsDBNull(value) Then
                        w.Write(CUShort(&HFFFF))
                    Else
                        ' Columns not taken as integers or booleans go out as NVARCHAR text in
                        ' invariant form, so floats, decimals and dates reach the client as
                        ' strings here, not as the types SQL Server would send.
                        Dim data = Encoding.Unicode.GetBytes(Convert.ToString(value, CultureInfo.InvariantCulture))
                        w.Write(CShort(data.Length))
                        w.Write(data)
                    End If
                ElseIf IsDBNull(value) Then
                    w.Write(CByte(0))
                ElseIf kinds(i) = 1 Then
                    w.Write(CByte(1))
                    w.Write(Convert.ToBoolean(value))
                ElseIf kinds(i) = 4 Then
                    w.Write(CByte(4))
                    w.Write(Convert.ToInt32(value))
                Else
                    w.Write(CByte(8))
                    w.Write(Convert.ToInt64(value))
                End If
            Next
        Next
        Return rows.Count
    End Function

End Class
