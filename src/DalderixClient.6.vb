Imports System.Text
Imports System.Net
Imports System.Net.Sockets

Partial Public Class DalderixClient
    Inherits System.Windows.Forms.Form

    Private Sub MenuItem113_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem113.Click
        If NoReg = 2 Then
            Filler = Translate("The program is expired", LanguageCode)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If
        Try
            LineNOC1 = 1
            RunEr = 0
            Dim pp As Int16 = ReadRemoteSet(2)

            Dim p1 As Int16 = pp

            Dim Reco As Boolean = RequestRecord(pp)

            If RunEr = 0 Then
                Dim Smes As String = Me.Text
                For Ii As Integer = 1 To 5
                    Me.Text = "Waiting..." & CStr(Ii) & "/" & CStr(5)
                    Application.DoEvents()
                    Threading.Thread.Sleep(1000)
                Next

                For Ii As Integer = 1 To p1
                    Me.Text = "Recording..." & CStr(Ii) & "/" & CStr(CInt(p1))
                    Application.DoEvents()
                    Threading.Thread.Sleep(1000)
                Next
                Threading.Thread.Sleep(2000)

                AryFile1 = New ArrayList
                Dim File1 As Int32 = ReadHost(0)
                If File1 = 1 Then
                    Me.Text = Smes
                    Exit Sub
                End If
                AryFile1.Sort()
                ReDim RemoteMarks(AryFile1.Count - 1)
                DataLong = 0
                UpButtomA = 0
                CountdA1 = 0
                DataSeqNo = 0
                Bmp2 = Nothing
                Bmp2 = New Bitmap(448, 128)
                LineNOa1 = 1
                DrawRemotePane()

                Me.Text = Smes

                LineNOC1 = 0
            Else
                LineNOC1 = 0
                Filler = Translate("File not found", LanguageCode)
                MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            End If
        Catch ex As Exception
            Filler = Translate("Network connect fail", LanguageCode)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
        End Try

    End Sub

    Public Property RemoteHost() As String
        Get

            Return m_sRemoteHost
        End Get
        Set(ByVal Value As String)
            m_sRemoteHost = Value
        End Set
    End Property

    Public Property RemotePort() As Integer
        Get

            Return m_iRemotePort
        End Get
        Set(ByVal Value As Integer)
            m_iRemotePort = Value
        End Set
    End Property

    Public Property RemotePath() As String
        Get

            Return m_sRemotePath
        End Get
        Set(ByVal Value As String)
            m_sRemotePath = Value
        End Set
    End Property

    Public Property RemotePassword() As String
        Get

            Return m_sRemotePassword
        End Get
        Set(ByVal Value As String)
            m_sRemotePassword = Value
        End Set
    End Property

    Public Property RemoteUser() As String
        Get

            Return m_sRemoteUser
        End Get
        Set(ByVal Value As String)
            m_sRemoteUser = Value
        End Set
    End Property

    Public Property MessageString() As String
        Get

            Return m_sMessageString
        End Get
        Set(ByVal Value As String)
            m_sMessageString = Value
        End Set
    End Property

    Public Function GetFileList(ByVal sMask As String) As String()
        Dim bytesRead As Integer
        m_sMes = ""
        If Not m_bLoggedIn Then
            Login()
        End If
        Dim clientSocket As Socket = CreateDataSocket()
        SendCommand("NLST " & sMask)
        If Not (m_iRetValue = 150 Or m_iRetValue = 125) Then
            MessageString = m_sReply
            clientSocket.Close()
            Throw New IO.IOException(m_sReply)
        End If
        m_sMes = ""
        Do
            Array.Clear(m_aBuffer, 0, m_aBuffer.Length)
            bytesRead = clientSocket.Receive(m_aBuffer, m_aBuffer.Length, 0)
            m_sMes = m_sMes + ASCII.GetString(m_aBuffer, 0, bytesRead)
        Loop While bytesRead > 0
        Dim str(0) As Char
        str(0) = Chr(10)
        Dim sSeparator As String() = m_sMes.Split(str)
        clientSocket.Close()
        ReadReply()
        If m_iRetValue <> 226 Then
            MessageString = m_sReply
        End If
        Return sSeparator
    End Function

    Public Function GetDirFileList(ByVal Mask As String) As String()
        Dim bytesRead As Integer

        m_sMes = ""
        If Not m_bLoggedIn Then
            Login()
        End If
        Dim clientSocket As Socket = CreateDataSocket()
        SendCommand("LIST")
        If Not (m_iRetValue = 150 Or m_iRetValue = 125) Then
            MessageString = m_sReply
            clientSocket.Close()
            Throw New IO.IOException(m_sReply)
        End If
        System.Threading.Thread.Sleep(700)

        m_sMes = ""
        Do
            Array.Clear(m_aBuffer, 0, m_aBuffer.Length)
            bytesRead = clientSocket.Receive(m_aBuffer, m_aBuffer.Length, 0)
            If LanguageCode = "(J)" Or LanguageCode = "(C)" Or LanguageCode = "(T)" Then
                m_sMes = m_sMes + Encoding.Default.GetString(m_aBuffer, 0, bytesRead)
            Else
                m_sMes = m_sMes + ASCII.GetString(m_aBuffer, 0, bytesRead)
            End If
        Loop While bytesRead > 0
        Dim str(0) As Char
        str(0) = Chr(10)
        Dim sSeparator As String() = m_sMes.Split(str)
        clientSocket.Close()
        ReadReply()

        If m_iRetValue <> 226 Then

            MessageString = m_sReply

        End If


        Return sSeparator
    End Function

    Public Function GetFileSize(ByVal sFileName As String) As Long
        If Not m_bLoggedIn Then
            Login()
        End If
        SendCommand("SIZE " & sFileName)
        Dim lSize As Long = 0
        If m_iRetValue = 213 Then
            lSize = Long.Parse(m_sReply.Substring(4))
        Else
            MessageString = m_sReply
        End If
        Return lSize
    End Function

    ''' <summary>
    ''' Connects the control socket, logs in with the user and password, and sets Run3 = 1 when the
    ''' server names a UNIX system, so that paths go out with "/". A refused login or no server
    ''' ends in an exception.
    ''' </summary>
    Public Function Login() As Boolean
        Dim ipHost As IPHostEntry = Dns.Resolve(m_sRemoteHost)
        m_objClientSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        m_objClientSocket.Connect(New IPEndPoint(ipHost.AddressList(0), m_iRemotePort))
        ReadReply()
        If m_iRetValue <> 220 Then
            CloseConnection()
            Throw New IO.IOException(m_sReply)
        End If
        SendCommand("USER " & m_sRemoteUser)
        If m_iRetValue = 331 Then
            SendCommand("PASS " & m_sRemotePassword)
        End If
        If Not (m_iRetValue = 230 Or m_iRetValue = 202) Then
            CloseConnection()
            Throw New IO.IOException(m_sReply)
        End If
        m_bLoggedIn = True
        SendCommand("SYST")
        If m_sReply.ToUpper.IndexOf("UNIX") >= 0 Then
            Run3 = 1
        End If
        SendCommand("TYPE I")
        Return True
    End Function

    ''' <summary>
    ''' Sends one command line and reads its reply.
    ''' </summary>
    Private Sub SendCommand(ByVal sCommand As String)
        Dim cmdBytes() As Byte = ASCII.GetBytes(sCommand & vbCrLf)
        m_objClientSocket.Send(cmdBytes, cmdBytes.Length, 0)
        ReadReply()
    End Sub

    ''' <summary>
    ''' Reads a whole reply, a multi-line one up to its last line "nnn text", into m_sReply and its
    ''' code into m_iRetValue. It reads a byte at a time, so it never takes the next reply's bytes.
    ''' </summary>
    Private Sub ReadReply()
        Dim sLine As String
        Do
            sLine = ""
            Do
                If m_objClientSocket.Receive(m_aBuffer, 1, 0) = 0 Then
                    Throw New IO.IOException("Connection closed")
                End If
                sLine = sLine & ChrW(m_aBuffer(0))
            Loop Until sLine.EndsWith(vbLf)
        Loop Until sLine.Length > 3 AndAlso IsNumeric(sLine.Substring(0, 3)) AndAlso sLine.Substring(3, 1) = " "
        m_sReply = sLine.Replace(vbCr, "").Replace(vbLf, "")
        m_iRetValue = CInt(m_sReply.Substring(0, 3))
    End Sub

    ''' <summary>
    ''' Asks for passive mode and connects a socket to the address and port of the 227 reply,
    ''' "227 Entering Passive Mode (h1,h2,h3,h4,p1,p2)".
    ''' </summary>
    Private Function CreateDataSocket() As Socket
        SendCommand("PASV")
        If m_iRetValue <> 227 Then
            Throw New IO.IOException(m_sReply)
        End If
        Dim sParts() As String = m_sReply.Substring(m_sReply.IndexOf("(") + 1).Split(")"c)(0).Split(","c)
        Dim ipEndPoint As New IPEndPoint(IPAddress.Parse(sParts(0) & "." & sParts(1) & "." & sParts(2) & "." & sParts(3)), CInt(sParts(4)) * 256 + CInt(sParts(5)))
        Dim clientSocket As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        clientSocket.Connect(ipEndPoint)
        Return clientSocket
    End Function

    ''' <summary>
    ''' Sends a command that changes the server's folders or files; a reply other than iOkCode
    ''' sets RunEr = 1 and leaves the connection as it is.
    ''' </summary>
    Private Sub SendFileCommand(ByVal sCommand As String, ByVal iOkCode As Integer)
        If Not m_bLoggedIn Then
            Login()
        End If
        SendCommand(sCommand)
        If m_iRetValue <> iOkCode Then
            RunEr = 1
            MessageString = m_sReply
        End If
    End Sub

    Public Sub ChangeDirectory(ByVal sDirName As String)
        SendFileCommand("CWD " & sDirName, 250)
    End Sub

    Public Sub DeleteFile(ByVal sFileName As String)
        SendFileCommand("DELE " & sFileName, 250)
    End Sub

    Public Sub RenameFile(ByVal sOldFileName As String, ByVal sNewFileName As String)
        SendFileCommand("RNFR " & sOldFileName, 350)
        If RunEr = 0 Then
            SendFileCommand("RNTO " & sNewFileName, 250)
        End If
    End Sub

    Public Sub CreateDirectory(ByVal sDirName As String)
        SendFileCommand("MKD " & sDirName, 257)
    End Sub

    Public Sub RemoveDirectory(ByVal sDirName As String)
        SendFileCommand("RMD " & sDirName, 250)
    End Sub

    ''' <summary>
    ''' Opens the data connection and sends sCommand for a transfer; a refusal sets RunEr = 1 and
    ''' gives Nothing.
    ''' </summary>
    Private Function OpenTransfer(ByVal sCommand As String) As Socket
        If Not m_bLoggedIn Then
            Login()
        End If
        Dim clientSocket As Socket = CreateDataSocket()
        SendCommand(sCommand)
        If Not (m_iRetValue = 150 Or m_iRetValue = 125) Then
            RunEr = 1
            MessageString = m_sReply
            clientSocket.Close()
            Return Nothing
        End If
        Return clientSocket
    End Function

    ''' <summary>
    ''' Closes the data connection and reads the transfer's closing reply.
    ''' </summary>
    Private Sub CloseTransfer(ByVal clientSocket As Socket)
        clientSocket.Close()
        ReadReply()
        If Not (m_iRetValue = 226 Or m_iRetValue = 250) Then
            RunEr = 1
            MessageString = m_sReply
        End If
    End Sub

    ''' <summary>
    ''' Downloads sFileName into sLocalFileName; with bResume it goes on from the local file's end.
    ''' </summary>
    Public Sub DownloadFile(ByVal sFileName As String, ByVal sLocalFileName As String, ByVal bResume As Boolean)
        Dim lOffset As Long = 0
        If bResume AndAlso IO.File.Exists(sLocalFileName) Then
            lOffset = New IO.FileInfo(sLocalFileName).Length
            SendFileCommand("REST " & lOffset, 350)
        End If
        Dim clientSocket As Socket = OpenTransfer("RETR " & sFileName)
        If clientSocket Is Nothing Then
            Exit Sub
        End If
        Dim output As New IO.FileStream(sLocalFileName, If(lOffset > 0, IO.FileMode.Append, IO.FileMode.Create))
        Do
            m_iBytes = clientSocket.Receive(m_aBuffer, m_aBuffer.Length, 0)
            output.Write(m_aBuffer, 0, m_iBytes)
        Loop While m_iBytes > 0
        output.Close()
        CloseTransfer(clientSocket)
    End Sub

    ''' <summary>
    ''' Uploads the local file into the current remote folder under its name, the part after the
    ''' last "\" of the device path; with bResume it goes on from the remote file's size.
    ''' </summary>
    Public Sub UploadFile(ByVal sFileName As String, ByVal bResume As Boolean)
        Dim input As New IO.FileStream(sFileName, IO.FileMode.Open, IO.FileAccess.Read)
        Dim sRemoteName As String = sFileName.Substring(sFileName.LastIndexOf("\") + 1)
        If bResume Then
            input.Seek(GetFileSize(sRemoteName), IO.SeekOrigin.Begin)
            SendFileCommand("REST " & input.Position, 350)
        End If
        Dim clientSocket As Socket = OpenTransfer("STOR " & sRemoteName)
        If clientSocket Is Nothing Then
            input.Close()
            Exit Sub
        End If
        Do
            m_iBytes = input.Read(m_aBuffer, 0, m_aBuffer.Length)
            clientSocket.Send(m_aBuffer, m_iBytes, 0)
        Loop While m_iBytes > 0
        input.Close()
        CloseTransfer(clientSocket)
    End Sub

    ''' <summary>
    ''' Says QUIT and closes the control connection.
    ''' </summary>
    Public Sub CloseConnection()
        If Not m_objClientSocket Is Nothing Then
            Try
                SendCommand("QUIT")
            Finally
                m_objClientSocket.Close()
                m_objClientSocket = Nothing
                m_bLoggedIn = False
            End Try
        End If
    End Sub

    Public Sub ListenClose()
        If Not m_objClientSocket Is Nothing Then
            m_objClientSocket.Close()
            m_objClientSocket = Nothing
        End If

        If Not m_objClientSocket2 Is Nothing Then

            If (m_objClientSocket2.Connected = True) Then
                m_objClientSocket2.Shutdown(SocketShutdown.Both)
            End If
            m_objClientSocket2.Close()
            m_objClientSocket2 = Nothing
        End If
    End Sub

    Public Function IpListen() As String
        Dim ipHost As IPHostEntry = Dns.Resolve(Dns.GetHostName())
        Dim ipAddr As IPAddress = ipHost.AddressList(0)
        Dim ipEndPoint As New IPEndPoint(ipAddr, 11000)
        m_objClientSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        Dim fff As String = ipAddr.ToString()
        ListenClose()
        Return fff
    End Function


    Public Sub Restart()
        ' After Stop Server, which disables itself, a session that ends does not listen again.
        If Not MenuItem104.Enabled Then Exit Sub
        ListenClose()
        StartListen(m_iRemotePort)
    End Sub

    Public Sub Restart1()
        StartListen(m_iRemotePort)
    End Sub

    Public Function StartListen(ByVal Nport As Int32) As Object
        RunEr = RunEr + 1
        HostDir = OpenDataDirIOFile
        m_iRemotePort = Nport
        If QuantityNO = 1 Then
            StartSeqNo = DateAndTime.Now.Hour * 3600 + DateAndTime.Now.Minute * 60 + DateAndTime.Now.Second - 3
            QuantityNO = 0
            m_clsBackgroundThread = New Threading.Thread(New Threading.ThreadStart(AddressOf DoWork))

            m_clsBackgroundThread.Start()
        End If
        System.Threading.ThreadPool.QueueUserWorkItem(New System.Threading.WaitCallback(AddressOf Listen))
        Return Nothing
    End Function

    Private Sub Listen(ByVal state As Object)

        Dim ipHost As IPHostEntry = Dns.Resolve(Dns.GetHostName())
        Dim ipAddr As IPAddress = ipHost.AddressList(0)
        Dim ipEndPoint As New IPEndPoint(ipAddr, m_iRemotePort)
        Dim mess1 As String = Nothing

        Dim mes As String = ipEndPoint.Address.ToString
        Try
            m_objClientSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            m_objClientSocket.Blocking = True
            m_objClientSocket.Bind(ipEndPoint)
            m_objClientSocket.Listen(10)
            m_objClientSocket2 = m_objClientSocket.Accept()
            Dim ComeIp As String = Nothing

            ComeIp = m_objClientSocket2.RemoteEndPoint.ToString()

            If ComeIps.IndexOf("," & ComeIp & ",") < 0 Then
                StartSeqNo = DateAndTime.Now.Hour * 3600 + DateAndTime.Now.Minute * 60 + DateAndTime.Now.Second - 3
                Dim t003 As String = "220 Service ready for new user.[" & mes & "]" & vbCrLf
                Dim data1() As Byte = ASCII.GetBytes(t003)
                m_objClientSocket2.Send(data1, data1.Length, 0)
                RowS1 = "Login:" & ComeIp & vbCrLf
                System.Threading.Thread.Sleep(500)
                ComeIps = ComeIps + "," + ComeIp + ","
            End If
            Dim rrtFlag As Integer = 0
            While True
                Application.DoEvents()
                Try
                    m_sMes = ""
                    Do
                        Array.Clear(m_aBuffer, 0, BLOCK_SIZE)
                        m_iBytes = m_objClientSocket2.Receive(m_aBuffer, m_aBuffer.Length, 0)
                        m_sMes = m_sMes + ASCII.GetString(m_aBuffer, 0, m_iBytes)
                    Loop While m_iBytes >= m_aBuffer.Length

                    mess1 = m_sMes
                    Application.DoEvents()
                    StartSeqNo = DateAndTime.Now.Hour * 3600 + DateAndTime.Now.Minute * 60 + DateAndTime.Now.Second - 3
                    RowS1 = mess1

                    System.Threading.Thread.Sleep(200)
                    m_sMes = ""
                    If RunIn = 1 Then
                        If mess1.Length > 4 AndAlso mess1.Substring(0, 4).ToUpper = "USER" Then
                            Dim SendUser As String = Trim(mess1.Substring(4)).ToUpper
                            SendUser = SendUser.Replace(vbCr, "")
                            SendUser = SendUser.Replace(vbLf, "")
                            Dim LimitUsers As String = LimitUser.ToUpper
                            If SendUser <> LimitUsers Then
                                SendReply("530 Not logged in.", m_objClientSocket2)
                                Exit While
                            End If
                        End If
                    End If

                    HandleCommand(mess1, m_objClientSocket2)

                    If mess1.Length >= 4 Then
                        If mess1.Substring(0, 4) = "TREC" Then
                            rrtFlag = 1
                            Exit While
                        ElseIf mess1.Substring(0, 4) = "QUIT" Then
                            Exit While
                        ElseIf mess1.Substring(0, 4) = "ABOR" Then
                            Exit While
                        End If

                    End If

                Catch ex As Exception
                    Exit While
                End Try
            End While


            If Not m_objClientSocket2 Is Nothing Then
                If (m_objClientSocket2.Connected = True) Then
                    m_objClientSocket2.Shutdown(SocketShutdown.Both)
                End If
                m_objClientSocket2.Close()
                m_objClientSocket2 = Nothing
            End If

            If rrtFlag = 1 Then
                If Not m_objClientSocket Is Nothing Then
                    m_objClientSocket.Close()
                    m_objClientSocket = Nothing
                End If

                rrtFlag = CInt(Val(mess1.Substring(4)))
                rrtFlag = TakeRecord(rrtFlag)
            End If

            Restart()

        Catch ex As Exception
            ListenClose()
        End Try
    End Sub

    ''' <summary>
    ''' Sends one reply line to the client.
    ''' </summary>
    Public Sub SendReply(ByVal sText As String, ByVal objSocket As Socket)
        Dim data1() As Byte = ASCII.GetBytes(sText & vbCrLf)
        objSocket.Send(data1, data1.Length, 0)
    End Sub

    ''' <summary>
    ''' The folder or file sPath names, from the home folder, in "/" form: absolute when it starts
    ''' with "/" or "\", else relative to DirString; ".." never leaves the home folder.
    ''' </summary>
    Private Function ServerPath(ByVal sPath As String) As String
        Dim aryParts As New ArrayList
        sPath = sPath.Replace("\", "/")
        If Not sPath.StartsWith("/") Then
            sPath = DirString & "/" & sPath
        End If
        For Each sPart As String In sPath.Split("/"c)
            If sPart = ".." Then
                If aryParts.Count > 0 Then aryParts.RemoveAt(aryParts.Count - 1)
            ElseIf sPart <> "" And sPart <> "." Then
                aryParts.Add(sPart)
            End If
        Next
        Return "/" & String.Join("/", CType(aryParts.ToArray(GetType(String)), String()))
    End Function

    ''' <summary>
    ''' Accepts the client's data connection on the passive socket, after the 150 reply.
    ''' </summary>
    Private Sub ServerOpenData(ByVal objSocket As Socket)
        SendReply("150 Opening data connection.", objSocket)
        ServerSocket1 = ServerSocket.Accept()
        ServerSocket.Close()
    End Sub

    Private Sub ServerCloseData(ByVal objSocket As Socket)
        ServerSocket1.Close()
        SendReply("226 Transfer complete.", objSocket)
    End Sub

    ''' <summary>
    ''' Answers one command line from the client as an FTP server does, within the home folder
    ''' HostDir; DirString is the current folder. An empty line means the client has gone.
    ''' </summary>
    Public Sub HandleCommand(ByVal sText As String, ByVal objSocket As Socket)
        If sText = "" Then
            Throw New IO.IOException("Connection closed")
        End If
        sText = sText.Replace(vbCr, "").Replace(vbLf, "")
        Dim sArg As String = ""
        Dim iSpace As Integer = sText.IndexOf(" ")
        If iSpace > 0 Then
            sArg = sText.Substring(iSpace + 1)
            sText = sText.Substring(0, iSpace)
        End If
        sText = sText.ToUpper
        If sText = "CDUP" Then sArg = ".."
        Dim sPath As String = ServerPath(sArg)
        Dim sFile As String = HostDir & sPath
        Select Case sText
            Case "USER"
                DirString = "/"
                SendReply("331 User name okay, need password.", objSocket)
            Case "PASS"
                SendReply("230 User logged in.", objSocket)
            Case "SYST"
                SendReply("215 Windows_CE", objSocket)
            Case "PWD"
                SendReply("257 """ & DirString & """", objSocket)
            Case "CWD", "CDUP"
                If IO.Directory.Exists(sFile) Then
                    DirString = sPath
                    SendReply("250 Directory changed.", objSocket)
                Else
                    SendReply("550 Directory not found.", objSocket)
                End If
            Case "TYPE", "NOOP"
                SendReply("200 OK.", objSocket)
            Case "PASV"
                ServerPortUse = If(ServerPortUse < ServerPortEnd, ServerPortUse + 1, ServerPortstart)
                Dim ipAddr As IPAddress = CType(objSocket.LocalEndPoint, IPEndPoint).Address
                ServerSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
                ServerSocket.Bind(New IPEndPoint(ipAddr, ServerPortUse))
                ServerSocket.Listen(1)
                SendReply("227 Entering Passive Mode (" & ipAddr.ToString.Replace(".", ",") & "," & (ServerPortUse \ 256) & "," & (ServerPortUse Mod 256) & ").", objSocket)
            Case "LIST", "NLST"
                ' LIST lines take the Unix "ls -l" form that ReadHost and OpenRemoteDir parse.
                Dim sList As New StringBuilder
                For Each Info As IO.FileSystemInfo In New IO.DirectoryInfo(HostDir & DirString).GetFileSystemInfos()
                    Dim sDate As String = Info.LastWriteTime.ToString(If(Info.LastWriteTime > Now.AddMonths(-6), "MMM dd HH:mm", "MMM dd yyyy"), Globalization.CultureInfo.InvariantCulture)
                    If sText = "NLST" Then
                        sList.Append(Info.Name & vbCrLf)
                    ElseIf TypeOf Info Is IO.DirectoryInfo Then
                        sList.Append("drwxr-xr-x 1 owner group 0 " & sDate & " " & Info.Name & vbCrLf)
                    Else
                        sList.Append("-rw-r--r-- 1 owner group " & CType(Info, IO.FileInfo).Length & " " & sDate & " " & Info.Name & vbCrLf)
                    End If
                Next
                ServerOpenData(objSocket)
                ServerSocket1.Send(Encoding.Default.GetBytes(sList.ToString))
                ServerCloseData(objSocket)
            Case "RETR"
                If IO.File.Exists(sFile) Then
                    ServerOpenData(objSocket)
                    ServerSocket1.Send(IO.File.ReadAllBytes(sFile))
                    ServerCloseData(objSocket)
                Else
                    SendReply("550 File not found.", objSocket)
                End If
            Case "STOR"
                ServerOpenData(objSocket)
                Dim output As New IO.FileStream(sFile, IO.FileMode.Create)
                Dim aData(BLOCK_SIZE) As Byte
                Dim iBytes As Integer
                Do
                    iBytes = ServerSocket1.Receive(aData)
                    output.Write(aData, 0, iBytes)
                Loop While iBytes > 0
                output.Close()
                ServerCloseData(objSocket)
            Case "SIZE"
                If IO.File.Exists(sFile) Then
                    SendReply("213 " & New IO.FileInfo(sFile).Length, objSocket)
                Else
                    SendReply("550 File not found.", objSocket)
                End If
            Case "QUIT"
                SendReply("221 Goodbye.", objSocket)
            Case "TREC"
                SendReply("200 Recording " & sArg & " seconds.", objSocket)
            Case Else
                ' The server offers download, upload and change of folder only: DELE, RNFR, RNTO,
                ' MKD, RMD and the rest are refused.
                SendReply("502 Command not implemented.", objSocket)
        End Select
    End Sub

    ''' <summary>
    ''' The seconds that a remote recording lasts, kept in Temp\DalderixFTPRemoteSet.txt, which is
    ''' written with 10 on first use. SetNo is the setting the caller asks for; the file keeps only
    ''' this one.
    ''' </summary>
    Public Function ReadRemoteSet(ByVal SetNo As Int16) As Int16
        If Not IO.File.Exists(OpenDataDirTemp & "\DalderixFTPRemoteSet.txt") Then
            Dim Writer As New IO.StreamWriter(OpenDataDirTemp & "\DalderixFTPRemoteSet.txt", False, System.Text.Encoding.UTF8)
            Writer.WriteLine("10")
            Writer.Close()
        End If
        Dim Reader As New IO.StreamReader(OpenDataDirTemp & "\DalderixFTPRemoteSet.txt", System.Text.Encoding.UTF8)
        ReadRemoteSet = CShort(Reader.ReadLine())
        Reader.Close()
    End Function

    ''' <summary>
    ''' Asks the server to record for iSeconds; a refusal sets RunEr = 1.
    ''' </summary>
    Public Function RequestRecord(ByVal iSeconds As Int16) As Boolean
        SendFileCommand("TREC " & iSeconds, 200)
        Return RunEr = 0
    End Function

    ''' <summary>
    ''' Records iSeconds through the camera into the home folder, as a new file named by date and
    ''' time, and returns when the recording is done.
    ''' </summary>
    Public Function TakeRecord(ByVal iSeconds As Integer) As Integer
        camera = New HtcCamera()
        camera.Record(IO.Path.Combine(HostDir, Format(Now, "yyyyMMdd_HHmmss") & ".wav"), iSeconds)
        Return iSeconds
    End Function

End Class
