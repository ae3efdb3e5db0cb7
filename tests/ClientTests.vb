''' <summary>
''' The FTP client (connect, browse, download, upload, delete, rename, folders) against Debian's
''' pyftpdlib, through the file screen's own handlers.
''' </summary>
Public Class ClientTests
    <Fact>
    Public Sub ConnectListsTheServerFolderAndTheRootAndAWrongPasswordFails()
        Using Server As New PyFtpd()
            Dim F As DalderixClient = Connect(Server.Port, "u", "p")
            Assert.True(F.Panel2.Visible)
            Assert.Equal("dsub|dtop|fa.txt|fb.bin|fold.txt", Listing())
            Assert.Contains(AryFile.ToArray(), Function(Entry) CStr(Entry).StartsWith("dtmp^"))
            Assert.Contains(",127.0.0.1,", File.ReadAllText("Temp/ClientIPAddressData.txt"))
            F.MenuItem20.PerformClick()
            Assert.True(F.Panel1.Visible)
            Dim G As DalderixClient = Connect(Server.Port, "u", "wrong")
            Assert.Equal("Network connect fail", Messages.Last())
            Assert.False(G.Panel2.Visible)
            F.Close()
            G.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ListLinesGiveTypeNameSizeFolderAndDate()
        Using Server As New PyFtpd(True)
            Dim F As DalderixClient = Connect(Server.Port, "u", "p")
            Dim Old As String() = AryFile1.ToArray().Select(Function(Entry) CStr(Entry)).Single(Function(Entry) Entry.StartsWith("fold.txt^")).Split("^"c)
            Assert.Equal(New Date(2020, 1, 2), CDate(Old(1)))
            Assert.Equal({"3", "\"}, {Old(2), Old(3)})
            F.OpenRemoteDir("\sub", "sub")
            Assert.Equal("a..|fc.txt", Listing())
            Assert.Equal("\sub", CStr(AryFile1(0)).Split("^"c)(3))
            Assert.Equal(Now.Year, CDate(CStr(AryFile1(1)).Split("^"c)(1)).Year)
            Assert.EndsWith("^5^\sub^", CStr(AryFile1(1)))
            Directory.Delete(Path.Combine(Server.Root, "sub"), True)
            Assert.Throws(Of IOException)(Sub() F.OpenRemoteDir("\sub", "sub"))
            F.Close()
        End Using
    End Sub

    <Fact>
    Public Sub DownloadBringsTheMarkedFilesWholeIntoTheLocalFolder()
        Using Server As New PyFtpd()
            Dim F As DalderixClient = Connect(Server.Port, "u", "p")
            Dim Local As String = NewFolder()
            F.OpenLocalDir(DevicePath(Local))
            Tap(F.PictureBox2, 2)
            Tap(F.PictureBox2, 3)
            Click(F.MenuItem24)
            Assert.Equal({"Do you want to download?", "Transfer successful"}, Messages)
            Assert.Equal(File.ReadAllBytes(Path.Combine(Server.Root, "a.txt")), File.ReadAllBytes(Path.Combine(Local, "a.txt")))
            Assert.Equal(File.ReadAllBytes(Path.Combine(Server.Root, "b.bin")), File.ReadAllBytes(Path.Combine(Local, "b.bin")))
            Assert.Equal(3, AryFile.Count)
            F.Close()
        End Using
    End Sub

    <Fact>
    Public Sub UploadPutsTheMarkedFilesIntoTheRemoteFolderShown()
        Using Server As New PyFtpd()
            Dim F As DalderixClient = Connect(Server.Port, "u", "p")
            Dim Local As String = NewFolder()
            File.WriteAllBytes(Path.Combine(Local, "up.bin"), Enumerable.Range(0, 3000).Select(Function(i) CByte(i Mod 7)).ToArray())
            File.WriteAllText(Path.Combine(Local, "up.txt"), "text")
            F.OpenLocalDir(DevicePath(Local))
            Tap(F.PictureBox3, 1)
            Tap(F.PictureBox3, 2)
            Tap(F.PictureBox2, 0)
            Click(F.MenuItem11)
            Assert.Equal({"Do you want to upload?", "Transfer successful"}, Messages)
            Assert.Equal(File.ReadAllBytes(Path.Combine(Local, "up.bin")), File.ReadAllBytes(Path.Combine(Server.Root, "sub", "up.bin")))
            Assert.Equal("text", File.ReadAllText(Path.Combine(Server.Root, "sub", "up.txt")))
            Assert.Equal("a..|fc.txt|fup.bin|fup.txt", Listing())
            F.Close()
        End Using
    End Sub

    <Fact>
    Public Sub DeleteTakesTheMarkedFilesAndARefusalIsAccessDenied()
        Using Server As New PyFtpd()
            Dim F As DalderixClient = Connect(Server.Port, "u", "p")
            Tap(F.PictureBox2, 2)
            Tap(F.PictureBox2, 3)
            Click(F.MenuItem26)
            Assert.Equal("dsub|dtop|fold.txt", Listing())
            File.Delete(Path.Combine(Server.Root, "old.txt"))
            Tap(F.PictureBox2, 2)
            Click(F.MenuItem26)
            Assert.Equal({"Do you want to delete?", "Access is denied"}, Messages)
            F.Close()
        End Using
    End Sub

    <Fact>
    Public Sub RenameAndCreateDirectoryGoThroughTheNamePanel()
        Using Server As New PyFtpd()
            Dim F As DalderixClient = Connect(Server.Port, "u", "p")
            Tap(F.PictureBox2, 2)
            F.MenuItem29.PerformClick()
            Assert.Equal("a.txt", F.TextBox9.Text)
            F.TextBox9.Text = "renamed.txt"
            F.MenuItem36.PerformClick()
            Assert.True(F.Panel2.Visible)
            F.MenuItem32.PerformClick()
            F.MenuItem36.PerformClick()
            Assert.Equal("dNewDir|dsub|dtop|fb.bin|fold.txt|frenamed.txt", Listing())
            Assert.Equal("hello", File.ReadAllText(Path.Combine(Server.Root, "renamed.txt")))
            F.Close()
        End Using
    End Sub

    <Fact>
    Public Sub RemoveDirectoryOfATopLevelFolderListsTheRoot()
        Using Server As New PyFtpd()
            Dim F As DalderixClient = Connect(Server.Port, "u", "p")
            Tap(F.PictureBox2, 1)
            Assert.Equal("a..", Listing())
            Click(F.MenuItem33)
            Assert.Equal({"Do you want to delete?", "Transfer successful"}, Messages)
            Assert.False(Directory.Exists(Path.Combine(Server.Root, "top")))
            Assert.Equal("dsub|fa.txt|fb.bin|fold.txt", Listing())
            F.Close()
        End Using
    End Sub

    <Fact>
    Public Sub PanesOpenAFolderGoUpMarkScrollAndShiftByHalf()
        Using Server As New PyFtpd()
            Dim F As DalderixClient = Connect(Server.Port, "u", "p")
            Tap(F.PictureBox2, 0)
            Assert.Equal("a..|fc.txt", Listing())
            Tap(F.PictureBox2, 0)
            Assert.Equal("dsub|dtop|fa.txt|fb.bin|fold.txt", Listing())
            Tap(F.PictureBox2, 2)
            Assert.EndsWith("S^", DisPlayNo1(2))
            F.MenuItem35.PerformClick()
            Assert.EndsWith("N^", DisPlayNo1(2))
            F.MenuItem34.PerformClick()
            Assert.EndsWith("S^", DisPlayNo1(3))
            F.VScrollBar2.Value = 1
            Assert.Contains("^dtop^", DisPlayNo1(0))
            Dim Local As String = NewFolder()
            Directory.CreateDirectory(Path.Combine(Local, "inner"))
            File.WriteAllText(Path.Combine(Local, "note.txt"), "note")
            F.OpenLocalDir(DevicePath(Local))
            Tap(F.PictureBox3, 1)
            Assert.Equal(DevicePath(Path.Combine(Local, "inner")), CStr(AryFile(0)).Split("^"c)(3))
            Tap(F.PictureBox3, 0)
            Assert.Equal(3, AryFile.Count)
            F.MenuItem3.PerformClick()
            Assert.EndsWith("S^", DisPlayNo(2))
            F.MenuItem5.PerformClick()
            Assert.EndsWith("N^", DisPlayNo(2))
            F.HScrollBar1.Value = 1
            Assert.Equal({-224, -224}, {F.PictureBox2.Left, F.PictureBox3.Left})
            F.HScrollBar1.Value = 0
            Assert.Equal(0, F.PictureBox2.Left)
            F.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ViewShowsATextFileOrAnImageAtTheLocalCursor()
        Using Server As New PyFtpd()
            Dim F As DalderixClient = Connect(Server.Port, "u", "p")
            Dim Local As String = NewFolder()
            File.WriteAllText(Path.Combine(Local, "note.txt"), "some text")
            Using Picture As New Bitmap(40, 30)
                Picture.Save(Path.Combine(Local, "pic.png"), Imaging.ImageFormat.Png)
            End Using
            F.OpenLocalDir(DevicePath(Local))
            Tap(F.PictureBox3, 1)
            F.MenuItem8.PerformClick()
            Assert.Equal("some text", F.TextBox6.Text)
            Assert.True(F.Panel5.Visible)
            F.MenuItem16.PerformClick()
            Tap(F.PictureBox3, 2)
            F.MenuItem8.PerformClick()
            Assert.Equal(New Size(240, 180), F.PictureBox4.Image.Size)
            F.MenuItem16.PerformClick()
            Assert.True(F.Panel2.Visible)
            F.Close()
        End Using
    End Sub
End Class
