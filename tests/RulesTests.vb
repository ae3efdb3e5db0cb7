Imports System.Runtime.InteropServices

''' <summary>
''' The rules under the screens: field splitting, the server's folder rules, and the native memory
''' helpers over the coredll stand-in.
''' </summary>
Public Class RulesTests
    <Fact>
    Public Sub SplitFieldsKeepsEmptyFieldsAndDropsTextAfterTheLastSeparator()
        Dim F As DalderixClient = NewClient()
        Assert.Equal({"a", "", "b"}, F.SplitFields(Text.Encoding.UTF8.GetBytes("a^^b^c"), 2).ToArray())
        Assert.Equal({"", "x", "ü"}, F.SplitFields(Text.Encoding.UTF8.GetBytes(",x,ü,"), 1).ToArray())
        F.Close()
    End Sub

    <Fact>
    Public Sub ServerFoldersStayInsideTheHomeFolder()
        Dim Home As String = NewFolder()
        Directory.CreateDirectory(Path.Combine(Home, "a", "b"))
        Dim S As DalderixClient = NewClient()
        Dim Port As Integer = FreePort()
        QuantityNO = 0
        OpenDataDirIOFile = Home
        RunIn = 0
        S.StartListen(Port)
        Assert.True(WaitFor(Function() Listens(Port)))
        Using Client As New Net.Sockets.TcpClient("127.0.0.1", Port)
            Dim Reader As New StreamReader(Client.GetStream())
            Dim Writer As New StreamWriter(Client.GetStream()) With {.AutoFlush = True}
            Assert.StartsWith("220 ", Reader.ReadLine())
            For Each Exchange As String() In {({"USER x", "331"}), ({"CWD a\b", "250"}), ({"PWD", "257 ""/a/b"""}), ({"CWD ../../..", "250"}),
                                               ({"PWD", "257 ""/"""}), ({"CWD /a", "250"}), ({"CDUP", "250"}), ({"CWD missing", "550"}),
                                               ({"PWD", "257 ""/"""}), ({"RETR missing", "550"}), ({"MKD c", "502"}), ({"QUIT", "221"})}
                Writer.Write(Exchange(0) & vbCrLf)
                Assert.StartsWith(Exchange(1), Reader.ReadLine())
            Next
        End Using
        Assert.ThrowsAny(Of IOException)(Sub() S.HandleCommand("", Nothing))
        StopServer(S)
    End Sub

    <Fact>
    Public Sub MemoryHelpersAllocateZeroWriteResizeAndFree()
        Dim Block As IntPtr = MarshalPda.AllocHLocal(64)
        Dim Bytes(63) As Byte
        Marshal.Copy(Block, Bytes, 0, 64)
        Assert.All(Bytes, Sub(B) Assert.Equal(0, B))
        MarshalPda.FreeHLocal(Block)
        Dim Text As IntPtr = MarshalPda.StringToHLocalUni("abc")
        Assert.Equal("abc", Marshal.PtrToStringUni(Text))
        Text = MarshalPda.ReAllocHLocal(Text, 4096)
        Assert.Equal("abc", Marshal.PtrToStringUni(Text, 3))
        MarshalPda.FreeHLocal(Text)
        Dim Status As String = ""
        Memory.TestProc(Status)
        Assert.Equal("Freed successfully", Status)
    End Sub
End Class
