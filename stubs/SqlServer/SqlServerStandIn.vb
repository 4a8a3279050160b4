' A stand-in for SQL Server, for running and testing this project where no SQL Server can be had.
' It is no database engine: it speaks as much TDS 7.4 (without TLS) as System.Data.SqlClient needs
' to log in and run the program's batches, and it keeps in memory only a catalog of the databases
' and of the names of the objects created in each.
' Start: mono SqlServer.exe <user ID> <password> [port, 1433 when left out]
Public Class SqlServerStandIn
    Private ReadOnly UserID As String
    Private ReadOnly Password As String
    ' Each database with the names of the objects created in it; names compare without regard to case.
    Private ReadOnly Catalog As New Dictionary(Of String, HashSet(Of String))(StringComparer.OrdinalIgnoreCase)

    Public Shared Sub Main(ByVal args() As String)
        Dim server As New SqlServerStandIn(args(0), args(1))
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1," & server.Start(If(args.Length > 2, CInt(args(2)), 1433)))
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Sub New(ByVal UserID As String, ByVal Password As String)
        Me.UserID = UserID
        Me.Password = Password
        Catalog.Add("master", New HashSet(Of String)(StringComparer.OrdinalIgnoreCase))
    End Sub

    ''' <summary>Listens on 127.0.0.1 (port 0 takes a free one) and returns the port.</summary>
    Public Function Start(ByVal Port As Integer) As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, Port)
        listener.Start()
        Dim acceptor As New Thread(Sub()
                                       Do
                                           Dim connection As New Thread(AddressOf Serve)
                                           connection.IsBackground = True
                                           connection.Start(listener.AcceptTcpClient())
                                       Loop
                                   End Sub)
        acceptor.IsBackground = True
        acceptor.Start()
        Return CType(listener.LocalEndpoint, IPEndPoint).Port
    End Function

    ' Serves one connection, a message at a time, until the client closes it.
    Private Sub Serve(ByVal Client As Object)
        Using tcp As TcpClient = CType(Client, TcpClient), stream As NetworkStream = tcp.GetStream()
            Dim database As String = Nothing
            Try
                Do
                    Dim type As Byte
                    Dim body() As Byte = ReadMessage(stream, type)
                    Dim reply As New MemoryStream
                    Dim w As New BinaryWriter(reply)
                    Select Case type
                        Case &H12 ' PRELOGIN: VERSION, and ENCRYPTION 2 (not supported), so no TLS follows
                            w.Write(New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 16, 0, 0, 0, 0, 0, 2})
                        Case &H10 ' LOGIN7
                            database = Login(body, w)
                        Case 1 ' SQLBatch: ALL_HEADERS, whose first 4 bytes give its length, then the text
                            Dim headers As Integer = BitConverter.ToInt32(body, 0)
                            RunBatch(Encoding.Unicode.GetString(body, headers, body.Length - headers), database, w)
                        Case Else
                            Continue Do
                    End Select
                    Send(stream, reply.ToArray())
                Loop
            Catch ex As IOException
            End Try
        End Using
    End Sub

    Private Shared Function ReadMessage(ByVal Stream As Stream, ByRef Type As Byte) As Byte()
        Dim body As New MemoryStream
        Dim header(7) As Byte
        Do
            ReadFully(Stream, header)
            Type = header(0)
            Dim part(header(2) * 256 + header(3) - 9) As Byte
            ReadFully(Stream, part)
            body.Write(part, 0, part.Length)
        Loop Until (header(1) And 1) = 1
        Return body.ToArray()
    End Function

    Private Shared Sub ReadFully(ByVal Stream As Stream, ByVal Buffer() As Byte)
        Dim done As Integer = 0
        While done < Buffer.Length
            Dim count As Integer = Stream.Read(Buffer, done, Buffer.Length - done)
            If count = 0 Then Throw New EndOfStreamException()
            done += count
        End While
    End Sub

    ' Sends a reply as type 4 packets of at most 4096 bytes, the last with status 1.
    Private Shared Sub Send(ByVal Stream As Stream, ByVal Data() As Byte)
        Dim offset As Integer = 0
        Dim id As Integer = 1
        Do
            Dim size As Integer = Math.Min(4088, Data.Length - offset)
            Dim packet(size + 7) As Byte
            packet(0) = 4
            packet(1) = If(offset + size = Data.Length, 1, 0)
            packet(2) = (size + 8) >> 8
            packet(3) = (size + 8) And &HFF
            packet(6) = id And &HFF
            Array.Copy(Data, offset, packet, 8, size)
            Stream.Write(packet, 0, packet.Length)
            offset += size
            id += 1
        Loop Until offset = Data.Length
    End Sub

    ' Returns the login's database, or Nothing when the login failed.
    Private Function Login(ByVal Body() As Byte, ByVal W As BinaryWriter) As String
        Dim user As String = LoginString(Body, 40)
        Dim database As String = LoginString(Body, 68)
        If database = "" Then database = "master"
        If user <> UserID OrElse LoginString(Body, 44, True) <> Password Then
            WriteError(W, 18456, "Login failed for user '" & user & "'.")
            Return Nothing
        End If
        SyncLock Catalog
            If Not Catalog.ContainsKey(database) Then
                WriteError(W, 4060, "Cannot open database """ & database & """ requested by the login. The login failed.")
                Return Nothing
            End If
        End SyncLock
        W.Write(CByte(&HE3)) ' ENVCHANGE: the database
        W.Write(CUShort(3 + 2 * database.Length))
        W.Write(CByte(1))
        WriteBVarChar(W, database)
        WriteBVarChar(W, "")
        Const Program As String = "SQL Server stand-in"
        W.Write(CByte(&HAD)) ' LOGINACK
        W.Write(CUShort(10 + 2 * Program.Length))
        W.Write(New Byte() {1, &H74, 0, 0, 4})
        WriteBVarChar(W, Program)
        W.Write(New Byte() {16, 0, 0, 0})
        WriteDone(W, 0, 0)
        Return database
    End Function

    ' The strings of LOGIN7 stand as (offset, length in characters) pairs from byte 36 of its body.
    Private Shared Function LoginString(ByVal Body() As Byte, ByVal At As Integer, Optional ByVal IsPassword As Boolean = False) As String
        Dim text(BitConverter.ToUInt16(Body, At + 2) * 2 - 1) As Byte
        Array.Copy(Body, BitConverter.ToUInt16(Body, At), text, 0, text.Length)
        If IsPassword Then
            ' The client swapped the nibbles of each byte, then XORed it with &HA5.
            For i As Integer = 0 To text.Length - 1
                Dim b As Integer = text(i) Xor &HA5
                text(i) = ((b << 4) Or (b >> 4)) And &HFF
            Next
        End If
        Return Encoding.Unicode.GetString(text)
    End Function

    Private Sub RunBatch(ByVal Sql As String, ByVal Database As String, ByVal W As BinaryWriter)
        Console.WriteLine("[" & Database & "] " & Sql)
        Const Name As String = "\[((?:[^\]]|\]\])*)\]"
        Dim count As Match = Regex.Match(Sql, "^\s*select\s+count\(\*\)\s+from\s+sys\.(databases|objects)\s+where\s+name\s*=\s*'((?:[^']|'')*)'\s*$", RegexOptions.IgnoreCase)
        Dim createDatabase As Match = Regex.Match(Sql, "^\s*create\s+database\s+" & Name, RegexOptions.IgnoreCase)
        Dim alterDatabase As Match = Regex.Match(Sql, "^\s*alter\s+database\s+" & Name & "\s+set\s", RegexOptions.IgnoreCase)
        Dim createObject As Match = Regex.Match(Sql, "^\s*create\s+(?:table|view|function|procedure)\s+(?:(?:dbo|\[dbo\])\.)?(?:" & Name & "|([^\s(.\[]+))", RegexOptions.IgnoreCase)
        SyncLock Catalog
            If Sql.Trim() = "" Then
                WriteDone(W, 0, 0)
            ElseIf count.Success Then
                Dim value As String = count.Groups(2).Value.Replace("''", "'")
                Dim names As ICollection(Of String) = If(count.Groups(1).Value.ToLower() = "databases", Catalog.Keys, Catalog(Database))
                W.Write(New Byte() {&H81, 1, 0, 0, 0, 0, 0, 0, 0, &H38, 0}) ' COLMETADATA: one INT4 column, no name
                W.Write(CByte(&HD1)) ' ROW
                W.Write(If(names.Contains(value), 1, 0))
                WriteDone(W, &H10, 1)
            ElseIf createDatabase.Success Then
                Dim value As String = createDatabase.Groups(1).Value.Replace("]]", "]")
                If value = "" Then
                    WriteError(W, 1038, "An object or column name is missing or empty.")
                ElseIf Catalog.ContainsKey(value) Then
                    WriteError(W, 1801, "Database '" & value & "' already exists. Choose a different database name.")
                Else
                    Catalog.Add(value, New HashSet(Of String)(StringComparer.OrdinalIgnoreCase))
                    WriteDone(W, 0, 0)
                End If
            ElseIf alterDatabase.Success Then
                Dim value As String = alterDatabase.Groups(1).Value.Replace("]]", "]")
                If Catalog.ContainsKey(value) Then
                    WriteDone(W, 0, 0)
                Else
                    WriteError(W, 911, "Database '" & value & "' does not exist. Make sure that the name is entered correctly.")
                End If
            ElseIf createObject.Success Then
                Dim value As String = If(createObject.Groups(1).Success, createObject.Groups(1).Value.Replace("]]", "]"), createObject.Groups(2).Value)
                If Catalog(Database).Add(value) Then
                    WriteDone(W, 0, 0)
                Else
                    WriteError(W, 2714, "There is already an object named '" & value & "' in the database.")
                End If
            Else
                WriteError(W, 50000, "The SQL Server stand-in does not support this batch.")
            End If
        End SyncLock
    End Sub

    Private Shared Sub WriteBVarChar(ByVal W As BinaryWriter, ByVal Text As String)
        W.Write(CByte(Text.Length))
        W.Write(Encoding.Unicode.GetBytes(Text))
    End Sub

    ' An ERROR token of class 16, then DONE with its error bit.
    Private Shared Sub WriteError(ByVal W As BinaryWriter, ByVal Number As Integer, ByVal Message As String)
        W.Write(CByte(&HAA))
        W.Write(CUShort(14 + 2 * Message.Length))
        W.Write(Number)
        W.Write(New Byte() {1, 16})
        W.Write(CUShort(Message.Length))
        W.Write(Encoding.Unicode.GetBytes(Message))
        W.Write(New Byte() {0, 0})
        W.Write(1)
        WriteDone(W, 2, 0)
    End Sub

    Private Shared Sub WriteDone(ByVal W As BinaryWriter, ByVal Status As UShort, ByVal Count As Long)
        W.Write(CByte(&HFD))
        W.Write(Status)
        W.Write(CUShort(0))
        W.Write(Count)
    End Sub
End Class
