' Drives the remote-file pane and a small file-server screen of a Windows Forms client. The
' remote-pane handlers read the listing lines in AryFile1 and the matching flags in RemoteMarks.
' They take the working folder from the first listing line and build each remote path from it,
' then call DownloadFile, DeleteFile, RenameFile, CreateDirectory or RemoveDirectory, setting
' RunEr to 0 before each call and treating 1 afterwards as access denied. After a change they
' reload the listing with OpenRemoteDir, sort it, resize RemoteMarks to the new count, clear the
' scroll counters and redraw. The server screen starts DoWork on a background thread, which logs
' through UpdateProgress and calls Restart on a timer until Stop Server sets QuantityNO to 1.
Partial Public Class DalderixClient
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Downloads each marked entry whose line starts with "f" into the local folder FillerDir, in
    ''' listing order. Before any transfer, four checks run in turn: the marks array size, at least
    ''' one mark, the NoReg expiry flag and a Yes/No prompt. Any of them can end the handler with no
    ''' transfer.
    ''' </summary>
    Private Sub MenuItem24_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem24.Click
        Dim i As Int32
        Dim MsgBoxx As Int16
        Dim FillerAAa As String


        ' RemoteMarks holds one flag per entry of AryFile1. If it is shorter, it was sized for
        ' an older listing and no selection is valid.
        If AryFile1.Count > RemoteMarks.Length Then
            FillerAAa = Translate("File not selected. Press Enter to select file.", LanguageCode)
            MsgBoxx = MsgBox(FillerAAa, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If


        Dim CountTx As Int32
        Dim Path As String
        Dim LocalName As String
        Dim EntryFields As ArrayList

        CountTx = 0
        ' Exit For stops at the first mark, so CountTx only ever ends as 0 or 1; it serves as a
        ' found flag, not a count.
        For i = 0 To AryFile1.Count - 1
            If RemoteMarks(i) = 1 Then
                CountTx = CountTx + 1
                Exit For
            End If

        Next

        If CountTx = 0 Then
            FillerAAa = Translate("File not selected. Press Enter to select file.", LanguageCode)
            MsgBoxx = MsgBox(FillerAAa, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If

        ' File Content
        If NoReg = 2 Then
            Filler = Translate("The program is expired", LanguageCode)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If


        FillerAAa = Translate("Do you want to Download?", LanguageCode)
        MsgBoxx = MsgBox(FillerAAa, MsgBoxStyle.YesNo, MessageTitle)
        If MsgBoxx = MsgBoxResult.No Then
            Exit Sub
        End If

        Dim DriveXX As String
        ' The first listing entry decides the remote folder. An entry starting with "a" gives
        ' Item(3) of its SplitFields result; otherwise the root "\" is used.
        Path = AryFile1(0)
        ' This runs before any Try, so an empty first listing line makes Substring throw out of
        ' the handler.
        FillerAAa = Path.Substring(0, 1)

        ' SplitFields receives the UTF-8 bytes of the line; Item(0) is read below as the name with
        ' its one-letter type prefix, and Item(3) as the folder when the line starts with "a".
        EntryFields = SplitFields(System.Text.Encoding.UTF8.GetBytes(Path), 2)
        If FillerAAa = "a" Then


            DriveXX = EntryFields.Item(3)
        Else
            DriveXX = "\"
        End If


        Dim CountFile, CountFolder As Int32
        Dim OldName As String
        CountFolder = 0


        OldName = Me.Text
        ShowWaitCursor()
        ' First pass: counts only the marked "f" entries, so the title reads "Load..n/total". For
        ' example, three marked entries, two of them "f", show "Load..1/2" and then "Load..2/2",
        ' and the third is skipped.
        For i = 0 To AryFile1.Count - 1
            If RemoteMarks(i) = 1 Then
                Path = AryFile1(i)
                FillerAAa = Path.Substring(0, 1)

                If FillerAAa = "f" Then
                    CountFolder = CountFolder + 1
                End If

            End If

        Next


        ' The inner Try shows the raw exception text and exits. Errors after it, from OpenLocalDir
        ' or the success message, reach this outer handler and show "Network connect fail"
        ' instead.
        Try
            ShowWaitCursor()

            Try
                CountFile = 1
                For i = 0 To AryFile1.Count - 1
                    If RemoteMarks(i) = 1 Then
                        Path = AryFile1(i)
                        FillerAAa = Path.Substring(0, 1)
                        EntryFields = SplitFields(System.Text.Encoding.UTF8.GetBytes(Path), 2)
                        If FillerAAa = "f" Then

                            Me.Text = "Load.." & CountFile & "/" & CountFolder
                            ' Item(0) still carries the type letter; dropping the first character
                            ' turns "freport.txt" into "report.txt".
                            LocalName = EntryFields.Item(0)
                            LocalName = LocalName.Substring(1)

                            ' The root check avoids a doubled separator. DriveXX "\" gives
                            ' "\report.txt", DriveXX "\docs" gives "\docs\report.txt", and with
                            ' Run3 = 1 the latter becomes "/docs/report.txt".
                            If DriveXX = "\" Then
                                Path = DriveXX & LocalName
                            Else
                                Path = DriveXX & "\" & LocalName
                            End If
                            If Run3 = 1 Then
                                Path = Path.Replace("\", "/")
                            End If

                            RunEr = 0
                            ' FillerDir is joined by the same rule, so the local copy keeps the
                            ' remote file name.
                            If FillerDir = "\" Then
                                DownloadFile(Path, FillerDir & LocalName, False)
                            Else
                                DownloadFile(Path, FillerDir & "\" & LocalName, False)
                            End If
                            ' A refusal stops the whole loop. Files already copied stay on disk,
                            ' and the remaining marked entries are not tried.
                            If RunEr = 1 Then
                                HideWaitCursor()
                                Filler = Translate("Access is denied", LanguageCode)
                                MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
                                Me.Text = OldName
                                Exit Sub

                            End If
                            ' A one-second pause follows each file, so n files take at least n
                            ' seconds.
                            Threading.Thread.Sleep(1000)
                            CountFile = CountFile + 1

                        End If
                    End If

                Next
            Catch ex1 As Exception
                HideWaitCursor()

                MessageBox.Show(ex1.Message)
                Me.Text = OldName
                Exit Sub
            Finally


            End Try

            ' Runs only when the loop finished without a refusal or exception.
            OpenLocalDir(FillerDir)

            HideWaitCursor()
            Filler = Translate("Transfer successful", LanguageCode)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)


            Me.Text = OldName
        Catch ex2 As Exception
            HideWaitCursor()
            Filler = Translate("Network connect fail", LanguageCode)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Me.Text = OldName
        End Try
Serror:


    End Sub


    ''' <summary>
    ''' Marks every listing entry. ReDim sizes the array to exactly AryFile1.Count; an empty listing
    ''' gives a zero-length array, and then the loop does not run.
    ''' </summary>
    Private Sub MenuItem34_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem34.Click
        Cursor.Current = Cursors.WaitCursor


        ReDim RemoteMarks(AryFile1.Count - 1)
        For i As Int32 = 0 To AryFile1.Count - 1

            RemoteMarks(i) = 1

        Next
        ' Puts the highlight back on the first line before the pane is redrawn.
        LineNOa1 = 1
        DrawRemotePane()
        Cursor.Current = Cursors.Default


    End Sub

    ''' <summary>
    ''' ReDim without Preserve creates a fresh array of zeros, which clears every mark at once.
    ''' </summary>
    Private Sub MenuItem35_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem35.Click

        ReDim RemoteMarks(AryFile1.Count - 1)
        LineNOa1 = 1
        DrawRemotePane()


    End Sub


    ''' <summary>
    ''' Deletes each marked "f" entry, with the same checks, folder choice and path rules as the
    ''' download handler but with no expiry check. On success, it reloads the folder listing.
    ''' </summary>
    Private Sub MenuItem26_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem26.Click
        Dim i As Int32
        Dim MsgBoxx As Int16
        Dim FillerAAa As String
        If AryFile1.Count > RemoteMarks.Length Then
            FillerAAa = Translate("File not selected. Press Enter to select file.", LanguageCode)
            MsgBoxx = MsgBox(FillerAAa, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If

        Dim CountTx As Int32
        Dim Path As String
        Dim LocalName As String
        Dim EntryFields As ArrayList

        CountTx = 0
        For i = 0 To AryFile1.Count - 1
            If RemoteMarks(i) = 1 Then
                CountTx = CountTx + 1
                Exit For
            End If

        Next

        If CountTx = 0 Then
            FillerAAa = Translate("File not selected. Press Enter to select file.", LanguageCode)
            MsgBoxx = MsgBox(FillerAAa, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If
        FillerAAa = Translate("Do you want to Delete?", LanguageCode)
        MsgBoxx = MsgBox(FillerAAa, MsgBoxStyle.YesNo, MessageTitle)
        If MsgBoxx = MsgBoxResult.No Then
            Exit Sub
        End If


        Dim DriveXX As String
        Path = AryFile1(0)
        ' As in the download handler, the first listing line decides the folder: Item(3) for an
        ' "a" line, otherwise the root.
        FillerAAa = Path.Substring(0, 1)

        EntryFields = SplitFields(System.Text.Encoding.UTF8.GetBytes(Path), 2)
        If FillerAAa = "a" Then


            DriveXX = EntryFields.Item(3)
        Else
            DriveXX = "\"
        End If

        Dim CountFile, CountFolder As Int32
        Dim OldName As String = Me.Text
        CountFolder = 0

        ShowWaitCursor()
        ' Counts the marked "f" entries for the "Delete..n/total" title.
        For i = 0 To AryFile1.Count - 1
            If RemoteMarks(i) = 1 Then
                Path = AryFile1(i)
                FillerAAa = Path.Substring(0, 1)

                If FillerAAa = "f" Then
                    CountFolder = CountFolder + 1
                End If

            End If

        Next
        Try
            ShowWaitCursor()
            Try
                CountFile = 1
                For i = 0 To AryFile1.Count - 1
                    If RemoteMarks(i) = 1 Then
                        Path = AryFile1(i)
                        FillerAAa = Path.Substring(0, 1)


                        EntryFields = SplitFields(System.Text.Encoding.UTF8.GetBytes(Path), 2)

                        If FillerAAa = "f" Then

                            Me.Text = "Delete.." & CountFile & "/" & CountFolder
                            LocalName = EntryFields.Item(0)
                            LocalName = LocalName.Substring(1)

                            ' The path is joined the same way as for downloads, so "\" plus
                            ' "old.txt" gives "\old.txt".
                            If DriveXX = "\" Then
                                Path = DriveXX & LocalName
                            Else
                                Path = DriveXX & "\" & LocalName
                            End If
                            If Run3 = 1 Then
                                Path = Path.Replace("\", "/")
                            End If

                            RunEr = 0
                            DeleteFile(Path)
                            ' Exiting on a refusal also skips the listing reload below, so the
                            ' pane keeps the listing from before the loop.
                            If RunEr = 1 Then
                                HideWaitCursor()
                                Filler = Translate("Access is denied", LanguageCode)
                                MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
                                Me.Text = OldName
                                Exit Sub

                            End If
                            Threading.Thread.Sleep(1000)
                            CountFile = CountFile + 1
                        End If
                    End If

                Next

                ' Reload sequence shared by every changing action. The ReDim keeps
                ' RemoteMarks.Length equal to AryFile1.Count, which the size check at the top of
                ' the download and delete handlers compares against. The counters, the 448 by 128
                ' bitmap and LineNOa1 are reset, so drawing starts again from the top.
                OpenRemoteDir(DriveXX, "")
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
            Catch ex1 As Exception
                ' OpenRemoteDir and the redraw are inside this Try, so their errors show the raw
                ' message here.
                HideWaitCursor()

                MessageBox.Show(ex1.Message)
                Me.Text = OldName
                Exit Sub
            Finally


            End Try


            HideWaitCursor()
            Filler = Translate("Transfer successful", LanguageCode)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Me.Text = OldName
        Catch ex2 As Exception
            HideWaitCursor()
            Filler = Translate("Network connect fail", LanguageCode)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Me.Text = OldName
        End Try
Serror:


    End Sub


    ''' <summary>
    ''' Prepares a rename of the entry in EditFillerText1. Only a line whose first field starts with
    ''' "f" opens the edit panel; for any other line CountFile stays 0 and the handler returns
    ''' without changing the screen.
    ''' </summary>
    Private Sub MenuItem29_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem29.Click
        Dim CountFile As Int32 = 0
        Dim FillerAAa, FilePath, EditFillerText2 As String
        Dim LocalName As String


        Dim EntryFields As ArrayList

        EditFillerText2 = EditFillerText1


        EntryFields = SplitFields(System.Text.Encoding.UTF8.GetBytes(EditFillerText2), 2)
        EditFillerText2 = EntryFields.Item(0)
        FillerAAa = EditFillerText2.Substring(0, 1)

        If FillerAAa = "f" Then
            ' Label10 keeps the old name, which MenuItem36 reads as the source path; TextBox9
            ' starts with the same text for editing.
            LocalName = EditFillerText2.Substring(1)

            Label10.Text = LocalName
            CountFile = CountFile + 1
        End If


        If CountFile = 0 Then
            Exit Sub
        End If



        ' Swaps the list panel for the edit panel and menu set; MenuItem27 and MenuItem36 on
        ' MainMenu6 leave it.
        Panel2.Visible = False
        Panel4.Location = New Point(0, 0)
        Panel4.Visible = True
        MenuItem27.Text = Translate("Done", LanguageCode)
        MenuItem36.Text = Translate("OK", LanguageCode)

        Label9.Text = Translate("New Name", LanguageCode) & "(" & Translate("ReName", LanguageCode) & ")"

        TextBox9.Text = Label10.Text
        Menu = MainMenu6
        ' OpenedBy tells MenuItem36 which action to run: 29 renames, any other value creates a folder.
        OpenedBy = 29

        TextBox9.Focus()

    End Sub

    ''' <summary>
    ''' Opens the same edit panel for a new folder, with an empty Label10 and "NewDir" as the
    ''' proposed name.
    ''' </summary>
    Private Sub MenuItem32_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem32.Click


        Panel2.Visible = False
        Panel4.Visible = True
        Panel4.Location = New Point(0, 0)
        MenuItem27.Text = Translate("Done", LanguageCode)
        MenuItem36.Text = Translate("OK", LanguageCode)

        Label9.Text = Translate("New Directory", LanguageCode)

        Label10.Text = ""
        TextBox9.Text = ("NewDir")

        Menu = MainMenu6
        ' See OpenedBy = 29 in MenuItem29; 32 falls to the create-folder branch.
        OpenedBy = 32

        TextBox9.Focus()
    End Sub

    ''' <summary>
    ''' Leaves the edit panel with no remote action and restores the list panel and MainMenu4.
    ''' </summary>
    Private Sub MenuItem27_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem27.Click
        Panel4.Visible = False
        Panel2.Visible = True
        Menu = MainMenu4
    End Sub

    ''' <summary>
    ''' Runs the action chosen by OpenedBy on the confirm button: a rename from Label10 to TextBox9
    ''' in the current folder, or a new folder named by TextBox9.
    ''' </summary>
    Private Sub MenuItem36_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem36.Click

        Dim DirName, DirName2, Path, FillerAAa As String
        Dim DriveX As String


        ' The folder again comes from the first listing line; an empty listing makes AryFile1(0)
        ' throw here, outside the Try.
        Path = AryFile1(0)
        FillerAAa = Path.Substring(0, 1)

        Dim EntryFields As ArrayList
        EntryFields = SplitFields(System.Text.Encoding.UTF8.GetBytes(Path), 2)


        If FillerAAa = "a" Then
            DriveX = EntryFields.Item(3)
        Else
            DriveX = "\"
        End If

        Dim CountXX As Int32
        CountXX = 0


        Dim OldName As String = Me.Text
        ShowWaitCursor()
        Try


            If OpenedBy = 29 Then

                ' Both paths join under the same folder, e.g. DriveX "\docs" with "a.txt" and
                ' "b.txt" gives "\docs\a.txt" to "\docs\b.txt".
                If DriveX = "\" Then
                    DirName = DriveX & Label10.Text
                Else
                    DirName = DriveX & "\" & Label10.Text
                End If

                If DriveX = "\" Then
                    Path = DriveX & TextBox9.Text
                Else
                    Path = DriveX & "\" & TextBox9.Text
                End If


                If Run3 = 1 Then
                    DirName = DirName.Replace("\", "/")
                    Path = Path.Replace("\", "/")
                End If

                RunEr = 0
                RenameFile(DirName, Path)
                If RunEr = 1 Then
                    HideWaitCursor()
                    Filler = Translate("Access is denied", LanguageCode)
                    MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
                    ' On refusal the edit panel stays open with the typed name, so the user can
                    ' change it or press Done.
                    Exit Sub

                End If
            Else

                RunEr = 0

                ' The typed name is passed as it stands, with no DriveX prefix and no slash
                ' conversion.
                CreateDirectory(TextBox9.Text)

                If RunEr = 1 Then
                    HideWaitCursor()
                    Filler = Translate("Access is denied", LanguageCode)
                    MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
                    Exit Sub

                End If

            End If

            ' Same reload sequence as after a delete, then the list panel and MainMenu4 come back.
            OpenRemoteDir(DriveX, "")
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

            Panel4.Visible = False
            Panel2.Visible = True
            Menu = MainMenu4
            HideWaitCursor()
        Catch ex1 As Exception
            HideWaitCursor()
            Filler = Translate("Network connect fail", LanguageCode)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Me.Text = OldName

        End Try
Serror:

        Exit Sub
    End Sub

    ''' <summary>
    ''' Removes the folder currently listed. The Yes/No prompt comes first; after it, the handler
    ''' quietly returns unless the first line starts with "a" and the listing holds only that one
    ''' line.
    ''' </summary>
    Private Sub MenuItem33_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem33.Click
        Dim MsgBoxx As Int32
        Dim FillerAAa As String

        ' FillerAAa is Nothing here, and VB concatenation treats Nothing as an empty string, so
        ' the prompt is just the translated text.
        FillerAAa = FillerAAa & Translate("Do you want to Delete?", LanguageCode)
        MsgBoxx = MsgBox(FillerAAa, MsgBoxStyle.YesNo, MessageTitle)

        If MsgBoxx = MsgBoxResult.No Then
            Exit Sub
        End If

        Dim Path, DirName, DirName2, FillerAAa2 As String
        Dim DriveX As String

        Path = AryFile1(0)
        FillerAAa = Path.Substring(0, 1)

        Dim EntryFields As ArrayList
        EntryFields = SplitFields(System.Text.Encoding.UTF8.GetBytes(Path), 2)
        If FillerAAa = "a" Then


            DriveX = EntryFields.Item(3)
        Else
            DriveX = "\"
            Exit Sub
        End If

        ' One line means the listing holds only the "a" line, so no other entries are shown.
        If AryFile1.Count > 1 Then
            Exit Sub
        End If

        Dim FolderLenght As Int32


        ' Parent of DriveX: "\a\b" gives "\a". For "\a" the index is 0 and the parent is the root.
        FolderLenght = DriveX.LastIndexOf("\")
        If FolderLenght = 0 Then
            DirName2 = "\"
        Else
            DirName2 = DriveX.Substring(0, FolderLenght)
        End If


        Dim CountXX As Int32
        CountXX = 0


        Dim OldName As String = Me.Text
        Try
            ' Opens the parent with ".." before the removal, so RemoveDirectory runs after leaving
            ' the folder being removed.
            OpenRemoteDir(DirName2, "..")

            ' Only DriveX is converted; DirName2 keeps backslashes. For "\a\b" with Run3 = 1, the
            ' call receives "/a/b", while the reloads use "\a".
            If Run3 = 1 Then
                DriveX = DriveX.Replace("\", "/")
            End If
            RunEr = 0
            RemoveDirectory(DriveX)
            If RunEr = 1 Then
                Filler = Translate("Access is denied", LanguageCode)
                MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)

                ' Even on refusal, the pane is reloaded from the parent, so it matches the folder
                ' now open.
                OpenRemoteDir(DirName2, "")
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
                Exit Sub

            End If
            ' Pauses one second, then lists the parent folder, where the removed folder should no
            ' longer appear.
            Threading.Thread.Sleep(1000)
            OpenRemoteDir(DirName2, "")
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

            Filler = Translate("Transfer successful", LanguageCode)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Me.Text = OldName
        Catch ex1 As Exception
            Filler = Translate("Network connect fail", LanguageCode)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Me.Text = OldName

        End Try
Serror:

        Exit Sub
    End Sub

    ''' <summary>
    ''' Pans the two picture boxes together by half of the 448-pixel bitmap width. Value 0 shows the
    ''' left half; any other value moves both boxes 224 pixels left. PictureBox3 stays 128 pixels
    ''' below PictureBox2.
    ''' </summary>
    Private Sub HScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HScrollBar1.ValueChanged
        Dim PhotoPoint As Point

        If HScrollBar1.Value = 0 Then

            PhotoPoint.X = 0
        Else
            PhotoPoint.X = -224
        End If

        PhotoPoint.Y = 0
        PictureBox2.Location = PhotoPoint
        PhotoPoint.Y = 128

        PictureBox3.Location = PhotoPoint
    End Sub

    ''' <summary>
    ''' Background loop started by Run Server. Times are seconds since midnight: 13:05:10 gives
    ''' 13*3600+5*60+10 = 47110. It calls Restart once more than DelayNo seconds have passed since
    ''' StartSeqNo.
    ''' </summary>
    Sub DoWork()
        Dim ReadSystemDate As Int32
        Dim ReadTimeSeqNo As Int32
        Dim ReadShowTimeString, ReadShowTimeString2 As String

ReadResetTime:
        ReadSystemDate = 0

        ReadTimeSeqNo = Now.Hour * 3600 + Now.Minute * 60 + Now.Second
        ' A time below StartSeqNo means midnight has passed. Restart then fires only between
        ' DelayNo and 600. For example, StartSeqNo 86300 (23:58:20) and a time of 00:03:10 (190)
        ' gives 190 > 180 and 190 < 600, so Restart runs.
        If ReadTimeSeqNo < StartSeqNo Then
            If ReadTimeSeqNo > DelayNo And ReadTimeSeqNo < 600 Then
                ReadSystemDate = 1
            End If
        Else
            If ReadTimeSeqNo > (StartSeqNo + DelayNo) Then
                ReadSystemDate = 1
            End If
        End If
ReadResetTimex:
        If ReadSystemDate = 1 Then
            ReadShowTimeString = Format(Now.Hour, "00") & ":" & Format(Now.Minute, "00") & ":" & Format(Now.Second, "00") & "  Reset Listen(3 minute)" & vbCrLf
            UpdateProgress(String.Format(ReadShowTimeString))
            ' Restarting moves StartSeqNo to now, so the next restart is again DelayNo seconds
            ' away.
            StartSeqNo = Now.Hour * 3600 + Now.Minute * 60 + Now.Second

            Restart()
        End If
        Application.DoEvents()


        ' RowS1 carries the newest status text and ColS1 the last one handled. A line is logged
        ' only when the text changes and is neither empty nor a bare CrLf. ColS1 takes the new
        ' value even when the text is not logged, so the same text is never logged twice in a row.
        If RowS1 <> ColS1 Then
            If RowS1 <> "" And RowS1 <> vbCrLf Then

                ReadShowTimeString2 = Format(Now.Hour, "00") & ":" & Format(Now.Minute, "00") & ":" & Format(Now.Second, "00") & "  " & RowS1
                UpdateProgress(ReadShowTimeString2)
            End If
            ColS1 = RowS1
        End If
Serror:


        ' The loop has no wait and repeats until MenuItem104 sets QuantityNO to 1. The check runs
        ' once per pass, so one more pass may finish after Stop.
        If QuantityNO <> 1 Then

            GoTo ReadResetTime

        End If

    End Sub
    ''' <summary>
    ''' Lets UpdateProgress pass itself to Invoke with a single string argument.
    ''' </summary>
    Delegate Sub UpdateProgressDelegate(ByVal Message As String)

    ''' <summary>
    ''' Appends a log line from any thread. Off the UI thread it calls itself again through Invoke,
    ''' which blocks the caller until the line is added. On the UI thread, it selects the new last
    ''' item and sends WM_VSCROLL with SB_BOTTOM, so the newest line stays in view.
    ''' </summary>
    Sub UpdateProgress(ByVal Message As String)
        If Me.InvokeRequired Then
            Dim args(0) As Object
            args(0) = Message
            Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), args)

        Else
            Me.ListView101.Items.Add(New ListViewItem(Message))
            ListView101.Focus()
            ListView101.Items(ListView101.Items.Count - 1).Selected = True
            Call SendMessage(ListView101.Handle, WM_VSCROLL, SB_BOTTOM, Nothing)

        End If
    End Sub
    ''' <summary>
    ''' Starts the server: it checks that the home folder exists and the expiry flag, then hides the
    ''' settings fields, shows the log list, resets the log state and starts DoWork before
    ''' StartListen.
    ''' </summary>
    Private Sub MenuItem103_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem103.Click

        If Not IO.Directory.Exists(TextBox102.Text) Then
            Filler = Translate("Directory not found", LanguageCode)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        Else

            If NoReg = 2 Then
                Filler = Translate("The program is expired", LanguageCode)
                MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
                Exit Sub

            End If
            MenuItem104.Enabled = True
            MenuItem101.Enabled = False
            MenuItem103.Enabled = False

            MenuItem105.Enabled = False


            TextBox101.Visible = False
            TextBox102.Visible = False
            TextBox103.Visible = False

            Dim MyFont As Font
            Dim PhotoLocation As Point
            Dim PhotoSize As Size
            PhotoSize.Width = 240
            PhotoSize.Height = 244

            ListView101.Size = PhotoSize
            PhotoLocation.X = 0
            PhotoLocation.Y = 24

            ListView101.Location = PhotoLocation
            ListView101.Visible = True
            ListView101.BringToFront()
            Label106.Visible = False
            CheckBox101.Visible = False
            Label101.Visible = True
            Label102.Visible = False
            Label103.Visible = False
            Label104.Visible = False
            Label105.Visible = False

            ' Unchecked "anonymous" sets RunIn to 1, checked sets 0.
            If CheckBox101.Checked = False Then
                RunIn = 1
            Else
                RunIn = 0

            End If
            LimitUser = TextBox103.Text

            ' Must be 0 before the thread starts; a 1 left from an earlier Stop would end DoWork
            ' after its first pass.
            QuantityNO = 0

            OpenDataDirIOFile = TextBox102.Text

            MyFont = New Font("Arial", 10, (FontStyle.Regular))
            ListView101.Columns.Clear()
            ListView101.Font = MyFont

            ListView101.FullRowSelect = True

            ListView101.Columns.Add(New ColHeader(MessageTitle, 670, HorizontalAlignment.Left, True))


            ListView101.Items.Clear()
            ColS1 = ""
            RowS1 = ""
            ' 180 seconds matches the "Reset Listen(3 minute)" log text written by DoWork.
            DelayNo = 180

            ' Starts ten seconds in the past, clamped at 0: at 00:00:05 the value would be -5 and
            ' becomes 0.
            StartSeqNo = Now.Hour * 3600 + Now.Minute * 60 + Now.Second - 10
            If StartSeqNo < 0 Then
                StartSeqNo = 0
            End If
            ' DoWork runs on its own thread; the handle is kept in m_clsBackgroundThread.
            m_clsBackgroundThread = New Threading.Thread(AddressOf DoWork)
            m_clsBackgroundThread.Start()




            ' The port is passed as the text typed in TextBox101, which defaults to "21".
            StartListen(TextBox101.Text)
        End If

    End Sub

    ''' <summary>
    ''' Opens the server screen with this machine's address, port 21, the user name and the Server
    ''' folder as the home folder.
    ''' </summary>
    Private Sub MenuItem4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        ' A new Point is (0, 0), so the server panel is placed at the top-left corner.
        Dim PhotoLocation As Point
        Panel1.Visible = False
        Panel101.Location = PhotoLocation
        Panel101.Visible = True
        ListView101.Visible = False
        Label101.Text = IpListen()
        TextBox101.Text = "21"
        TextBox103.Text = TextBox3.Text
        TextBox102.Text = OpenDataDirServer
        MenuItem101.Text = Translate("Done", LanguageCode)
        MenuItem102.Text = Translate("Menu", LanguageCode)
        MenuItem103.Text = Translate("Run Server", LanguageCode)
        MenuItem104.Text = Translate("Stop Server", LanguageCode)
        MenuItem105.Text = Translate("Home Directory", LanguageCode)
        MenuItem106.Text = Translate("Done", LanguageCode)
        MenuItem107.Text = Translate("Accept", LanguageCode)
        Label102.Text = Translate("Port", LanguageCode)
        Label106.Text = Translate("User Name", LanguageCode)
        Label103.Text = Translate("Home Directory", LanguageCode)
        Label104.Text = Translate("Allow one connection only", LanguageCode)
        Label105.Text = Translate("Function: download Upload ChangeDirectory", LanguageCode)
        CheckBox101.Text = Translate("anonymous", LanguageCode)
        ' Stop stays disabled until Run Server enables it.
        MenuItem104.Enabled = False
        Me.Menu = MainMenu101
    End Sub

    ''' <summary>
    ''' Ends the log loop, closes the listening and session sockets, and puts the screen back as it
    ''' was before Run Server.
    ''' </summary>
    Private Sub MenuItem104_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem104.Click
        ' Setting QuantityNO first lets the DoWork loop end while the listening sockets close.
        QuantityNO = 1
        ListenClose()
        MenuItem104.Enabled = False
        MenuItem101.Enabled = True
        MenuItem103.Enabled = True
        MenuItem105.Enabled = True
        ' Re-shows the settings fields and labels that Run Server hid.
        TextBox101.Visible = True
        TextBox102.Visible = True
        TextBox103.Visible = True
        ListView101.Visible = False
        Label106.Visible = True
        CheckBox101.Visible = True
        Label102.Visible = True
        Label103.Visible = True
        Label104.Visible = True
        Label105.Visible = True
    End Sub

    ''' <summary>
    ''' Lists the parent of the home folder and the folders in it, to pick a new home folder.
    ''' </summary>
    Private Sub MenuItem105_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem105.Click, Button4.Click
        ' Also handled for Button4. A home folder that no longer exists is reported before any
        ' listing.
        If Not IO.Directory.Exists(TextBox102.Text) Then
            Filler = Translate("Directory not found", LanguageCode)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If
        Dim HomeDirectory As New IO.DirectoryInfo(TextBox102.Text)
        ListView101.Location = New Point(0, 0)
        ListView101.Size = Panel101.Size
        ListView101.Visible = True
        ListView101.BringToFront()
        ListView101.Columns.Clear()
        ListView101.Columns.Add(New ColHeader(Translate("Home Directory", LanguageCode), 238, HorizontalAlignment.Left, True))
        ListView101.Items.Clear()
        ' A drive root has no parent, so then only its subfolders are listed; otherwise the parent
        ' is the first item, and accepting it moves one level up.
        If Not HomeDirectory.Parent Is Nothing Then
            ListView101.Items.Add(HomeDirectory.Parent.FullName)
        End If
        ' Full paths are listed, so the accepted item can go straight into TextBox102.
        For Each Folder As IO.DirectoryInfo In HomeDirectory.GetDirectories()
            ListView101.Items.Add(Folder.FullName)
        Next
        Me.Menu = MainMenu102
    End Sub

    ''' <summary>
    ''' Hides the folder list and brings back the server menu without changing the home folder.
    ''' </summary>
    Private Sub MenuItem106_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem106.Click
        ListView101.Visible = False
        Me.Menu = MainMenu101
    End Sub

    Private Sub MenuItem107_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem107.Click
        ' With nothing selected, the home folder text stays as it was.
        If ListView101.SelectedItems.Count > 0 Then
            TextBox102.Text = ListView101.SelectedItems(0).Text
        End If
        ' Reuses the close handler to hide the list and restore MainMenu101.
        MenuItem106_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Leaves the server screen for the main panel and MainMenu1; it does not stop a running
    ''' server.
    ''' </summary>
    Private Sub MenuItem101_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem101.Click
        Panel101.Visible = False
        Panel1.Visible = True
        Me.Menu = MainMenu1
    End Sub

End Class
