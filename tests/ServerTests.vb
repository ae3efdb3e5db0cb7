''' <summary>
''' The program's own FTP server (StartListen) with this program's client members against it, and
''' the server screen. The client here logs in through ReadHost and changes folder through
''' OpenRemoteDir, not through the panes: the panes' drawing sets QuantityNO, which both share in one
''' process.
''' </summary>
Public Class ServerTests
    Private Function StartServer(ByVal Home As String, ByVal Anonymous As Boolean) As DalderixClient
        Dim S As DalderixClient = NewClient()
        Directory.CreateDirectory(Path.Combine(Home, "inner"))
        File.WriteAllText(Path.Combine(Home, "one.txt"), "one")
        File.WriteAllText(Path.Combine(Home, "inner", "two.txt"), "two")
        QuantityNO = 0
        OpenDataDirIOFile = Home
        RunIn = If(Anonymous, 0, 1)
        LimitUser = "u"
        S.ServerListPort = FreePort()
        S.StartListen(S.ServerListPort)
        WaitFor(Function() Listens(S.ServerListPort))
        Return S
    End Function

    Private Function LogIn(ByVal Port As Integer, ByVal User As String) As DalderixClient
        Dim F As DalderixClient = NewClient()
        F.TextBox1.Text = "127.0.0.1"
        F.TextBox2.Text = Port.ToString
        F.TextBox3.Text = User
        F.TextBox4.Text = "any"
        AryFile1 = New ArrayList
        F.ReadHost(0)
        Return F
    End Function

    <Fact>
    Public Sub ClientListsChangesFolderDownloadsAndUploadsAndDeleteIsRefused()
        Dim Home As String = NewFolder()
        Dim S As DalderixClient = StartServer(Home, False)
        Run3 = 0
        Dim F As DalderixClient = LogIn(S.ServerListPort, "u")
        Assert.Equal("dinner|fone.txt", Listing())
        Assert.Equal(0, Run3)
        F.OpenRemoteDir("\inner", "inner")
        Assert.Equal("a..|ftwo.txt", Listing())
        Dim Local As String = NewFolder()
        File.WriteAllText(Path.Combine(Local, "up.txt"), "up")
        RunEr = 0
        F.DownloadFile("\inner\two.txt", DevicePath(Local) & "\two.txt", False)
        F.UploadFile(DevicePath(Path.Combine(Local, "up.txt")), False)
        Assert.Equal(0, RunEr)
        Assert.Equal("two", File.ReadAllText(Path.Combine(Local, "two.txt")))
        Assert.Equal("up", File.ReadAllText(Path.Combine(Home, "inner", "up.txt")))
        F.DeleteFile("\one.txt")
        Assert.Equal(1, RunEr)
        Assert.True(File.Exists(Path.Combine(Home, "one.txt")))
        F.CloseConnection()
        WaitFor(Function() False, 0.3)
        Assert.ThrowsAny(Of Exception)(Sub() LogIn(S.ServerListPort, "someone"))
        WaitFor(Function() False, 0.3)
        Dim H As DalderixClient = LogIn(S.ServerListPort, "U")
        Assert.Equal("dinner|fone.txt", Listing())
        H.CloseConnection()
        StopServer(S)
        Assert.False(Listens(S.ServerListPort))
        F.Close()
        H.Close()
    End Sub

    <Fact>
    Public Sub RemoteRecordingLeavesANewClipAndAServerWithoutItRefuses()
        Dim Home As String = NewFolder()
        Dim S As DalderixClient = StartServer(Home, True)
        Dim F As DalderixClient = LogIn(S.ServerListPort, "anyone")
        RunEr = 0
        Assert.True(F.RequestRecord(1))
        Assert.True(WaitFor(Function() Directory.GetFiles(Home, "*.wav").Length = 1))
        WaitFor(Function() False, 0.5)
        AryFile1 = New ArrayList
        F.ReadHost(0)
        Assert.Contains(".wav", Listing())
        F.CloseConnection()
        WaitFor(Function() False, 0.3)
        Using Client As New Net.Sockets.TcpClient("127.0.0.1", S.ServerListPort)
            Dim Reader As New StreamReader(Client.GetStream())
            Dim Writer As New StreamWriter(Client.GetStream()) With {.AutoFlush = True}
            Reader.ReadLine()
            Writer.Write("TREC" & vbCrLf)
            Assert.StartsWith("200 ", Reader.ReadLine())
            Assert.Null(Reader.ReadLine())
        End Using
        Assert.True(WaitFor(Function() Listens(S.ServerListPort), 1))
        StopServer(S)
        Using Server As New PyFtpd()
            Dim G As DalderixClient = Connect(Server.Port, "u", "p")
            RunEr = 0
            Assert.False(G.RequestRecord(1))
            Assert.Equal(1, RunEr)
            G.Close()
        End Using
        F.Close()
    End Sub

    <Fact>
    Public Sub ServerScreenRunsLogsPicksAHomeFolderAndStops()
        Dim F As DalderixClient = NewClient()
        F.MenuItem4.PerformClick()
        Assert.True(F.Panel101.Visible)
        Assert.Equal("127.0.0.1", F.Label101.Text)
        Assert.Equal({"21", ".\Server"}, {F.TextBox101.Text, F.TextBox102.Text})
        Dim Home As String = NewFolder()
        Directory.CreateDirectory(Path.Combine(Home, "inner"))
        F.TextBox102.Text = Home
        F.MenuItem105.PerformClick()
        F.ListView101.Items(1).Selected = True
        F.MenuItem107.PerformClick()
        Assert.Equal(Path.Combine(Home, "inner"), F.TextBox102.Text)
        Dim Port As Integer = FreePort()
        F.TextBox101.Text = Port.ToString
        F.MenuItem103.PerformClick()
        Assert.True(WaitFor(Function() Listens(Port)))
        Using Client As New Net.Sockets.TcpClient("127.0.0.1", Port)
            Dim Reader As New StreamReader(Client.GetStream())
            Dim Writer As New StreamWriter(Client.GetStream()) With {.AutoFlush = True}
            Assert.StartsWith("220 ", Reader.ReadLine())
            Assert.True(WaitFor(Function() F.ListView101.Items.Cast(Of ListViewItem).Any(Function(Line) Line.Text.Contains("Login:127.0.0.1"))))
            Writer.Write("NOOP {1}" & vbCrLf)
            Assert.StartsWith("200 ", Reader.ReadLine())
            Assert.True(WaitFor(Function() F.ListView101.Items.Cast(Of ListViewItem).Any(Function(Line) Line.Text.Contains("NOOP {1}"))))
            Writer.Write("USER someone" & vbCrLf)
            Assert.True(WaitFor(Function() F.ListView101.Items.Cast(Of ListViewItem).Any(Function(Line) Line.Text.Contains("USER someone"))))
            Assert.StartsWith("530 ", Reader.ReadLine())
        End Using
        WaitFor(Function() False, 1)
        F.MenuItem104.PerformClick()
        WaitFor(Function() False, 0.5)
        Assert.False(Listens(Port))
        F.MenuItem101.PerformClick()
        Assert.True(F.Panel1.Visible)
        F.Close()
    End Sub
End Class
