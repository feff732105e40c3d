' Stand-in for a SQL Server named instance, which can't be had on these machines. It speaks only as much
' of the SQL Server Browser protocol (UDP port 1434) and of TDS (PRELOGIN, LOGIN7) as a SqlConnection needs
' to open one of the databases that it serves, or to be refused; it runs no queries and checks no login.
' Start: SqlServer.exe <instance> <database> [<database> ...] [/address:<loopback address>]
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module SqlServer
    'major, minor and build (two bytes, big-endian): 14.0.1000
    ReadOnly ServerVersion() As Byte = {14, 0, 3, 232}
    Dim InstanceName As String
    Dim Databases As New List(Of String)

    Sub Main(ByVal args() As String)
        Dim address As IPAddress = IPAddress.Loopback
        InstanceName = args(0)
        For Each arg In args.Skip(1)
            If arg.StartsWith("/address:") Then address = IPAddress.Parse(arg.Substring(9)) Else Databases.Add(arg)
        Next
        Dim listener As New TcpListener(address, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        Dim browser As New UdpClient(New IPEndPoint(address, 1434))
        Dim browserThread As New Thread(Sub() AnswerBrowser(browser, port)) With {.IsBackground = True}
        browserThread.Start()
        Console.WriteLine("Instance " & InstanceName & " listening on " & address.ToString & ", TCP port " & port)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim clientThread As New Thread(Sub() Serve(client)) With {.IsBackground = True}
            clientThread.Start()
        Loop
    End Sub

    'CLNT_UCAST_INST (0x04, the instance name, 0x00) gets SVR_RESP (0x05, the length, the instance's details)
    Sub AnswerBrowser(ByVal browser As UdpClient, ByVal port As Integer)
        Do
            Dim sender As IPEndPoint = Nothing
            Dim request() As Byte = browser.Receive(sender)
            If request.Length > 2 AndAlso request(0) = 4 AndAlso String.Equals(Encoding.ASCII.GetString(request, 1, request.Length - 1).TrimEnd(Chr(0)), InstanceName, StringComparison.OrdinalIgnoreCase) Then
                Dim details() As Byte = Encoding.ASCII.GetBytes("ServerName;" & Environment.MachineName & ";InstanceName;" & InstanceName & ";IsClustered;No;Version;" & ServerVersion(0) & "." & ServerVersion(1) & "." & (ServerVersion(2) * 256 + ServerVersion(3)) & ";tcp;" & port & ";;")
                Dim answer As New List(Of Byte) From {5}
                answer.AddRange(BitConverter.GetBytes(CUShort(details.Length)))
                answer.AddRange(details)
                browser.Send(answer.ToArray(), answer.Count, sender)
            End If
        Loop
    End Sub

    Sub Serve(ByVal client As TcpClient)
        Using client
            Dim stream As NetworkStream = client.GetStream()
            Do
                Dim packetType As Byte
                Dim message() As Byte = ReadMessage(stream, packetType)
                If message Is Nothing Then Exit Do
                Select Case packetType
                    Case &H12
                        SendMessage(stream, PreLoginAnswer(message))
                    Case &H10
                        SendMessage(stream, LoginAnswer(message))
                    Case Else
                        Exit Do
                End Select
            Loop
        End Using
    End Sub

    'a TDS message: packets of an 8-byte header (type, status, big-endian length, ...) and data, up to the one whose status has EOM (1)
    Function ReadMessage(ByVal stream As NetworkStream, ByRef packetType As Byte) As Byte()
        Dim message As New List(Of Byte)
        Do
            Dim header() As Byte = ReadBytes(stream, 8)
            If header Is Nothing Then Return Nothing
            packetType = header(0)
            Dim data() As Byte = ReadBytes(stream, header(2) * 256 + header(3) - 8)
            If data Is Nothing Then Return Nothing
            message.AddRange(data)
            If (header(1) And 1) = 1 Then Return message.ToArray()
        Loop
    End Function

    Function ReadBytes(ByVal stream As NetworkStream, ByVal count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim done As Integer = 0
        While done < count
            Dim got As Integer = stream.Read(buffer, done, count - done)
            If got = 0 Then Return Nothing
            done += got
        End While
        Return buffer
    End Function

    'the answer goes back as one tabular-result packet (type 4, EOM)
    Sub SendMessage(ByVal stream As NetworkStream, ByVal message As List(Of Byte))
        Dim length As Integer = message.Count + 8
        message.InsertRange(0, New Byte() {4, 1, CByte(length >> 8), CByte(length And 255), 0, 0, 1, 0})
        stream.Write(message.ToArray(), 0, message.Count)
    End Sub

    'answers the options that the client sends: VERSION, ENCRYPTION (not supported), INSTOPT (0: the instance it names is this one), MARS (off)
    Function PreLoginAnswer(ByVal request() As Byte) As List(Of Byte)
        Dim answered As New List(Of Tuple(Of Byte, Byte()))
        Dim i As Integer = 0
        While request(i) <> &HFF
            Dim value() As Byte = Nothing
            Select Case request(i)
                Case 0
                    value = ServerVersion.Concat(New Byte() {0, 0}).ToArray()
                Case 1
                    value = New Byte() {2}
                Case 2
                    Dim named As String = Encoding.ASCII.GetString(request, request(i + 1) * 256 + request(i + 2), request(i + 3) * 256 + request(i + 4)).TrimEnd(Chr(0))
                    value = New Byte() {If(named = "" OrElse named.Equals(InstanceName, StringComparison.OrdinalIgnoreCase), CByte(0), CByte(1))}
                Case 4
                    value = New Byte() {0}
            End Select
            If value IsNot Nothing Then answered.Add(Tuple.Create(request(i), value))
            i += 5
        End While
        'each option: token, big-endian offset and length of its value; 0xFF ends them, the values follow
        Dim answer As New List(Of Byte), values As New List(Of Byte)
        For Each opt In answered
            Dim offset As Integer = answered.Count * 5 + 1 + values.Count
            answer.AddRange(New Byte() {opt.Item1, CByte(offset >> 8), CByte(offset And 255), 0, CByte(opt.Item2.Length)})
            values.AddRange(opt.Item2)
        Next
        answer.Add(&HFF)
        answer.AddRange(values)
        Return answer
    End Function

    'LOGIN7: the TDS version (little-endian) at 4, the database's offset and length in characters at 68
    Function LoginAnswer(ByVal login() As Byte) As List(Of Byte)
        Dim tdsVersion() As Byte = login.Skip(4).Take(4).Reverse().ToArray()
        Dim since72 As Boolean = tdsVersion(0) >= &H72
        Dim database As String = Encoding.Unicode.GetString(login, BitConverter.ToUInt16(login, 68), BitConverter.ToUInt16(login, 70) * 2)
        Dim answer As New List(Of Byte)
        Dim body As New List(Of Byte)
        Dim doneStatus As Integer = 0
        If Databases.Contains(database, StringComparer.OrdinalIgnoreCase) Then
            'ENVCHANGE of the database (1), then LOGINACK: interface T-SQL (1), version, program name, program version
            body.Add(1)
            body.AddRange(BVarChar(database))
            body.AddRange(BVarChar("master"))
            AddToken(answer, &HE3, body)
            body = New List(Of Byte) From {1}
            body.AddRange(tdsVersion)
            body.AddRange(BVarChar("SqlServer stand-in"))
            body.AddRange(ServerVersion)
            AddToken(answer, &HAD, body)
        Else
            'ERROR 4060: number, state, class, message, server, procedure, line
            body.AddRange(BitConverter.GetBytes(4060))
            body.AddRange(New Byte() {1, 11})
            Dim text As String = "Cannot open database """ & database & """ requested by the login. The login failed."
            body.AddRange(BitConverter.GetBytes(CUShort(text.Length)))
            body.AddRange(Encoding.Unicode.GetBytes(text))
            body.AddRange(BVarChar(Environment.MachineName & "\" & InstanceName))
            body.AddRange(BVarChar(""))
            body.AddRange(If(since72, BitConverter.GetBytes(1), BitConverter.GetBytes(CShort(1))))
            AddToken(answer, &HAA, body)
            doneStatus = 2
        End If
        'DONE: status, current command, row count (8 bytes since TDS 7.2)
        answer.AddRange(New Byte() {&HFD, CByte(doneStatus), 0, 0, 0})
        answer.AddRange(New Byte(If(since72, 7, 3)) {})
        Return answer
    End Function

    Sub AddToken(ByVal answer As List(Of Byte), ByVal token As Byte, ByVal body As List(Of Byte))
        answer.Add(token)
        answer.AddRange(BitConverter.GetBytes(CUShort(body.Count)))
        answer.AddRange(body)
    End Sub

    Function BVarChar(ByVal text As String) As Byte()
        Return New Byte() {CByte(text.Length)}.Concat(Encoding.Unicode.GetBytes(text)).ToArray()
    End Function
End Module
