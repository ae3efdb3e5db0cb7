Imports System.Text
Imports System.Net
Imports System.Net.Sockets

Partial Public Class DalderixClient
    Inherits System.Windows.Forms.Form

    Private Sub MenuItem113_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If NoReg = 2 Then
            Filler = FillerSeqNoAdd("The program is expired", ThisYear)
            MsgBox(Filler, MsgBoxStyle.OkOnly, Smes1)
            Exit Sub
        End If
        Try
            LineNOC1 = 1
            RunEr = 0
            Dim pp As Int16 = ReadRomoteSet(2)

            Dim p1 As Int16 = pp

            Dim Reco As Boolean = ReTakeRecord(pp)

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
                    Exit Sub
                End If
                AryFile1.Sort()
                ReDim FillerSortby1(AryFile1.Count - 1)
                DataLong = 0
                UpButtomA = 0
                CountdA1 = 0
                DataSeqNo = 0
                Bmp2 = Nothing
                Bmp2 = New Bitmap(448, 128)
                LineNOa1 = 1
                InitDraw31()

                Me.Text = Smes

                LineNOC1 = 0
            Else
                LineNOC1 = 0
                Filler = FillerSeqNoAdd("File not found", ThisYear)
                MsgBox(Filler, MsgBoxStyle.OkOnly, Smes1)
            End If
        Catch ex As Exception
            Filler = FillerSeqNoAdd("Network connect fail", ThisYear)
            MsgBox(Filler, MsgBoxStyle.OkOnly, Smes1)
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
        End If
        m_sMes = ""
        Do
            Array.Clear(m_aBuffer, 0, m_aBuffer.Length)
            bytesRead = clientSocket.Receive(m_aBuffer, m_aBuffer.Length, 0)
            m_sMes = m_sMes + ASCII.GetString(m_aBuffer, 0, bytesRead)
        Loop While bytesRead >= m_aBuffer.Length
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
        End If
        System.Threading.Thread.Sleep(700)

        m_sMes = ""
        Do
            Array.Clear(m_aBuffer, 0, m_aBuffer.Length)
            bytesRead = clientSocket.Receive(m_aBuffer, m_aBuffer.Length, 0)
            If ThisYear = "(J)" Or ThisYear = "(C)" Or ThisYear = "(T)" Then
                m_sMes = m_sMes + Encoding.Default.GetString(m_aBuffer, 0, bytesRead)
            Else
                m_sMes = m_sMes + ASCII.GetString(m_aBuffer, 0, bytesRead)
            End If
        Loop While bytesRead >= m_aBuffer.Length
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
                                SendCommand1("530 Not logged in.", m_objClientSocket2)
                                Exit While
                            End If
                        End If
                    End If

                    ComeCommand(mess1, m_objClientSocket2)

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

                rrtFlag = CInt(Trim(mess1.Substring(mess1.IndexOf(" "))))
                rrtFlag = TakeRecord(rrtFlag)
            End If

            Restart()

        Catch ex As Exception
            ListenClose()
        End Try
    End Sub


End Class
