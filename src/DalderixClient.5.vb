Imports System.Net
Imports System.Net.Sockets
Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic.Strings
Partial Public Class DalderixClient
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Fills the connection fields from the login text boxes, logs in, lists the current remote
    ''' directory and appends one record per listing line to AryFile1, in the form
    ''' "&lt;d|f&gt;&lt;name&gt;^&lt;date&gt;^&lt;size&gt;^\^". It returns 0 whether or not Login
    ''' succeeds; when Login is False, AryFile1 is left untouched.
    ''' </summary>
    Public Function ReadHost(ByVal Sno As Short) As Short
        ShowWaitCursor()
        Dim Dr As ArrayList

        ' An empty host box yields the host value "anonymous", not an empty host.
        If TextBox1.Text = "" Then

            Me.m_sRemoteHost = "anonymous"

        Else
            Me.m_sRemoteHost = TextBox1.Text
        End If
        Me.m_sRemotePath = "."
        Me.m_sRemoteUser = TextBox3.Text
        Me.m_sRemotePassword = TextBox4.Text
        Me.m_sMessageString = ""
        ' The port text is converted to the numeric field implicitly, so text that is not a number
        ' throws here, before any connection is made.
        Me.m_iRemotePort = TextBox2.Text
        Me.m_bLoggedIn = False


        If Me.Login Then
            'get file
            Dim aryFiles() As String = Me.GetDirFileList("*.*")

            Dim strFile As String
            Dim aryTemp() As String

            Dim strFull As String
            Dim strFileType As String
            Dim strupdat As String
            Dim bFileName() As Byte
            Dim S5 As String
            Dim Tot1 As Integer
            ReDim aryTemp(13)

            For i As Integer = 0 To aryFiles.Length - 1
                strFile = aryFiles(i).ToString()

                ' Lines of five characters or fewer are skipped outright.
                If strFile.Length > 5 Then
                    Dim sin, sui, tot3, ix As Integer
                    sin = 0
                    tot3 = 1
                    ' Counts runs of spaces: sin rises only on the first space after a non-space,
                    ' and tot3 marks that the previous character was not a space. The loop stops
                    ' with ix on the space that opens the eighth run. For "drwxr-xr-x 2 u g 4096
                    ' Jan 5 12:30 my docs", ix stops before "my docs".
                    For ix = 0 To strFile.Length - 1
                        strupdat = strFile.Substring(ix, 1)
                        If strupdat = " " And tot3 = 1 Then
                            sin = sin + 1
                            tot3 = 0
                        Else
                            If strupdat <> " " Then
                                tot3 = 1
                            End If
                        End If
                        If sin = 8 Then
                            Exit For
                        End If
                    Next
                    ' A line with fewer than eight fields, such as the summary "total 12", is no entry.
                    If sin < 8 Then Continue For
                    ' Everything after the eighth space run is the name, trimmed, so spaces inside
                    ' a name survive.
                    strupdat = Trim(strFile.Substring(ix + 1))
                    strFile = Trim(strFile.Substring(0, ix))
                    ' Collapses repeated spaces in the first eight fields so that each field is
                    ' split by exactly one separator below.
                    Do
                        strFile = strFile.Replace("  ", " ")
                        sui = strFile.IndexOf("  ")
                    Loop Until sui < 0

                    ' "^" is the field separator of the records, so a name containing it cannot be
                    ' stored and its line is dropped.
                    If strupdat.IndexOf("^") < 0 Then

                        strFile = strFile.Replace(" ", "^")
                        strFile = strFile & "^" & strupdat
                        strFile = strFile.Replace(vbCr, "")
                        strFile = strFile & "^"
                        ' The eight fields and the name are joined with "^" and closed with "^".
                        ' After the split, Dr(0) holds the permissions, Dr(4) the size, Dr(5) the
                        ' month, Dr(6) the day, Dr(7) the time or year, and Dr(8) the name.
                        Tot1 = Encoding.UTF8.GetBytes(strFile).Length
                        ReDim bFileName(Tot1)
                        bFileName = Encoding.UTF8.GetBytes(strFile)

                        Dr = SplitFields(bFileName, 2)
                        strFileType = Dr(0)

                        ' Only a permissions string starting with "d" counts as a directory; links
                        ' and every other type become "f".
                        If strFileType.Substring(0, 1) = "d" Then
                            strFileType = "d"
                        Else
                            strFileType = "f"
                        End If

                        S5 = Dr(7)
                        ' A listing shows either a time such as "12:30" for recent entries or a
                        ' year for older ones. With a time, the current year is assumed, so "Jan 5
                        ' 12:30" becomes "Jan/5/<this year>".
                        If S5.IndexOf(":") > 0 Then
                            strupdat = Dr(5) & "/" & Dr(6) & "/" & Now.Year.ToString
                        Else
                            strupdat = Dr(5) & "/" & Dr(6) & "/" & Dr(7)
                        End If


                        ' CDate depends on the current culture; any text it cannot parse falls
                        ' back to today's date rather than dropping the entry.
                        Try
                            Tdate = CDate(strupdat)
                        Catch exp As Exception
                            Tdate = Now.Date
                        End Try

                        ' The trailing "\" records the directory the entry came from; the login
                        ' listing is treated as the root.
                        strupdat = strFileType & Dr(8) & "^" & Tdate.ToString & "^" & Dr(4) & "^\^"

                        AryFile1.Add(strupdat)
                    End If
                End If

            Next

        End If


        Try


        Catch ex As Exception
            HideWaitCursor()
            MessageBox.Show(ex.Message)
            MessageBox.Show("Message from FTP Server was:" & MessageString)

            CloseConnection()
            Return 1
        Finally

        End Try

        HideWaitCursor()

        Return 0
    End Function
    ''' <summary>
    ''' Changes to the remote directory Sno and rebuilds AryFile1 from its listing with the same
    ''' parsing as ReadHost. Each record carries Sno as its directory field so that
    ''' PictureBox2_MouseDown can build child and parent paths. Rs1 is not read.
    ''' </summary>
    Public Function OpenRemoteDir(ByVal Sno As String, ByVal Rs1 As String) As Short
        ShowWaitCursor()

        Dim Dr As ArrayList
        Dim rDir As String
        Dim strFile As String
        Dim aryTemp() As String

        Dim strFull As String
        Dim strFileType As String
        Dim strupdat As String
        Dim bFileName() As Byte
        Dim S5 As String
        Dim Tot1 As Integer

        ' The list is replaced, not extended, so the previous directory's records and their
        ' RemoteMarks indexes no longer apply.
        AryFile1 = New ArrayList

        ' Run3 = 1 turns the backslash paths kept in the records into forward-slash paths for the
        ' server; MenuItem18_Click sets Run3 to 0.
        If Run3 = 1 Then
            rDir = Sno.Replace("\", "/")
        Else
            rDir = Sno
        End If
        Me.ChangeDirectory(rDir)
        'get file
        Dim aryFiles() As String = Me.GetDirFileList("*.*")



        ' Every directory except the root gets a synthetic "a.." parent entry. Its "a" type letter
        ' sorts before "d" and "f", so after AryFile1.Sort it stays on the first row.
        If Sno <> "\" Then
            strupdat = "a..^" & Now.Date.ToString & "^" & "0" & "^" & Sno & "^"
            AryFile1.Add(strupdat)
        End If


        ReDim aryTemp(13)

        For i As Integer = 0 To aryFiles.Length - 1
            strFile = aryFiles(i).ToString()

            If strFile.Length > 5 Then
                Dim sin, sui, tot3, ix As Integer
                sin = 0
                tot3 = 1
                For ix = 0 To strFile.Length - 1
                    strupdat = strFile.Substring(ix, 1)
                    If strupdat = " " And tot3 = 1 Then
                        sin = sin + 1
                        tot3 = 0
                    Else
                        If strupdat <> " " Then
                            tot3 = 1
                        End If
                    End If
                    If sin = 8 Then
                        Exit For
                    End If
                Next
                ' A line with fewer than eight fields, such as the summary "total 12", is no entry.
                If sin < 8 Then Continue For
                strupdat = Trim(strFile.Substring(ix + 1))
                strFile = Trim(strFile.Substring(0, ix))
                Do
                    strFile = strFile.Replace("  ", " ")
                    sui = strFile.IndexOf("  ")
                Loop Until sui < 0
                ' Names containing "^" are dropped, as in ReadHost.
                If strupdat.IndexOf("^") >= 0 Then Continue For

                strFile = strFile.Replace(" ", "^")
                strFile = strFile & "^" & strupdat
                strFile = strFile.Replace(vbCr, "")
                strFile = strFile & "^"
                Tot1 = Encoding.UTF8.GetBytes(strFile).Length
                ReDim bFileName(Tot1)
                bFileName = Encoding.UTF8.GetBytes(strFile)

                Dr = SplitFields(bFileName, 2)
                strFileType = Dr(0)

                If strFileType.Substring(0, 1) = "d" Then
                    strFileType = "d"
                Else
                    strFileType = "f"
                End If

                S5 = Dr(7)
                If S5.IndexOf(":") > 0 Then
                    strupdat = Dr(5) & "/" & Dr(6) & "/" & Now.Year.ToString
                Else
                    strupdat = Dr(5) & "/" & Dr(6) & "/" & Dr(7)
                End If


                Try
                    Tdate = CDate(strupdat)

                Catch exp As Exception
                    Tdate = Now.Date
                End Try

                ' Unlike ReadHost, the directory field is the path that was opened, so navigation
                ' can continue from any depth.
                strupdat = strFileType & Dr(8) & "^" & Tdate.ToString & "^" & Dr(4) & "^" & Sno & "^"

                AryFile1.Add(strupdat)
            End If

        Next


        Try


        Catch ex As Exception
            HideWaitCursor()
            MessageBox.Show(ex.Message)
            MessageBox.Show("Message from FTP Server was:" & MessageString)

            CloseConnection()
            Return 1
        Finally

        End Try

        HideWaitCursor()

        Return 0
    End Function
#Region " Control Events "

    ''' <summary>
    ''' Closes the FTP connection, ignoring any error, and returns to the first panel and main menu.
    ''' </summary>
    Private Sub MenuItem20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem20.Click
        Try
            CloseConnection()


        Catch ex As Exception

        End Try

        Panel2.Visible = False
        Panel1.Visible = True
        Me.Menu = MainMenu1

    End Sub

    ''' <summary>
    ''' Connects to the entered server and switches to the remote browsing panel. The order matters:
    ''' save the entered values, load the local side, read the remote listing, sort it, size
    ''' RemoteMarks to match, reset the view state, then draw.
    ''' </summary>
    Private Sub MenuItem18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem18.Click
        Dim i As Short

        Dim sno As Integer
        Dim Stitle As String

        Stitle = Translate("Note:The charge for the connection to the network", LanguageCode)
        i = MsgBox(Stitle, MsgBoxStyle.YesNo, MessageTitle)
        If i = MsgBoxResult.No Then
            Exit Sub
        End If



        ' The internet probe is skipped for link-local (169.254) and 192.168 addresses. For other
        ' hosts, if neither probe URL answers, the method gives up before any FTP work.
        If Not TextBox1.Text.StartsWith("169.254") And Not TextBox1.Text.StartsWith("192.168") Then
            Dim req As System.Net.WebRequest
            Dim rsp As System.Net.WebResponse
            Dim uri As System.Uri
            uri = New System.Uri("http://www.google.com/")
            req = System.Net.WebRequest.Create(uri)
            Try
                rsp = req.GetResponse
                rsp.Close()
                req = Nothing
            Catch ex As Exception
                Dim req1 As System.Net.WebRequest
                Dim rsp1 As System.Net.WebResponse
                Dim uri1 As System.Uri
                uri1 = New System.Uri("http://mobile.msn.com/pocketpc")
                req1 = System.Net.WebRequest.Create(uri1)
                Try
                    rsp1 = req1.GetResponse
                    rsp1.Close()
                    req1 = Nothing
                Catch ex1 As Exception
                    HideWaitCursor()
                    req = Nothing
                    req1 = Nothing
                    Filler = Translate("Network connect fail", LanguageCode)
                    MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
                    Exit Sub
                End Try
            End Try

        End If

        FillerS4 = Translate("Local", LanguageCode)
        FillerS3 = Translate("Romote", LanguageCode)

        Run3 = 0
        Run4 = 0
        Try
            ' Only non-empty, trimmed values are saved, each to its own file under
            ' OpenDataDirTemp.
            If Trim(TextBox1.Text) <> "" Then
                AddSavedValue(OpenDataDirTemp & "\" & "ClientIPAddressData.txt", Trim(TextBox1.Text))

            End If
            If Trim(TextBox3.Text) <> "" Then
                AddSavedValue(OpenDataDirTemp & "\" & "ClientUserIDData.txt", Trim(TextBox3.Text))

            End If
            If Trim(TextBox4.Text) <> "" Then
                AddSavedValue(OpenDataDirTemp & "\" & "ClientPasswordData.txt", Trim(TextBox4.Text))

            End If
            IpAdd = TextBox1.Text
            ReadLocal()
            AryFile1 = New ArrayList
            sno = ReadHost(0)
            ' ReadHost returns 1 from its error path; the panels and menus are then left
            ' unchanged.
            If sno = 1 Then
                Exit Sub
            End If
            ' Sorting orders records by their type letter first, so "a.." comes before directories
            ' ("d"), and directories before files ("f").
            AryFile1.Sort()
            ' One mark per record, all 0. With an empty listing this gives a zero-length array,
            ' which DrawRemotePane never indexes.
            ReDim RemoteMarks(AryFile1.Count - 1)
            DataLong = 0
            UpButtomA = 0
            CountdA1 = 0
            DataSeqNo = 0

            Bmp2 = Nothing
            ' The pane bitmap is 448 by 128 pixels, matching the six-row layout that
            ' PictureBox2_MouseDown maps clicks onto.
            Bmp2 = New Bitmap(448, 128)
            LineNOa1 = 1
            DrawRemotePane()

            MenuItem20.Text = Translate("Done", LanguageCode)
            MenuItem23.Text = Translate("Menu", LanguageCode)
            MenuItem24.Text = Translate("Download", LanguageCode)
            MenuItem26.Text = Translate("Delete", LanguageCode) + "(" + FillerS3 + ")"
            MenuItem29.Text = Translate("ReName", LanguageCode) + "(" + FillerS3 + ")"
            MenuItem32.Text = Translate("CreateDirectory", LanguageCode) + "(" + FillerS3 + ")"
            MenuItem33.Text = Translate("RemoveDirectory", LanguageCode) + "(" + FillerS3 + ")"
            MenuItem34.Text = Translate("All Selected", LanguageCode) + "(" + FillerS3 + ")"
            MenuItem35.Text = Translate("All Unselected", LanguageCode) + "(" + FillerS3 + ")"
            MenuItem11.Text = Translate("Upload", LanguageCode)
            MenuItem3.Text = Translate("All Selected", LanguageCode) + "(" + FillerS4 + ")"
            MenuItem5.Text = Translate("All Unselected", LanguageCode) + "(" + FillerS4 + ")"
            MenuItem8.Text = Translate("View", LanguageCode) + "(" + FillerS4 + "-" + Translate("Cursor", LanguageCode) + ")"
            MenuItem12.Text = Translate("File", LanguageCode)
            MenuItem113.Text = Translate("Record", LanguageCode) + "(" + FillerS3 + ")"

            Panel2.Location = New Point(0, 0)
            Panel2.Visible = True
            Panel1.Visible = False

            Me.Menu = MainMenu4

            Tab2 = 18
        Catch ex As Exception
            HideWaitCursor()
            Filler = Translate("Network connect fail", LanguageCode)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
        End Try

    End Sub
    ''' <summary>
    ''' Builds DisPlayNo1 rows 0 to 5 from AryFile1, starting at record CountdA1, then has a
    ''' DataDraw2 render them into Bmp2 and shows the result in PictureBox2. Each row is "B^" for
    ''' the highlighted row UpButtomA or "W^" otherwise, followed by the record and a mark letter.
    ''' </summary>
    Private Sub DrawRemotePane()


        Dim w As Integer
        Dim H As Integer
        Dim Rs As String
        Dim Rs1 As String
        Dim Rs2 As String
        Dim p As Point
        Dim L2 As Graphics
        Dim ii4 As Integer
        Dim ran As Random = New Random()

        H = 0


        H = 0
        ' Clears slots 0 to 6. Slot 10 holds the status text and is set separately below.
        Do

            DisPlayNo1(H) = ""
            H = H + 1
        Loop Until H > 6
        H = 0

        OverSeqGameNo = 1
        QuantityNO = 1
        WideNO = 448
        SubWideNO = 128

        If AryFile1.Count > 0 Then

            ' GotNo1 = 1 makes VScrollBar2_ValueChanged ignore the value set here, so drawing does
            ' not trigger a recursive redraw.
            GotNo1 = 1
            VScrollBar2.Maximum = AryFile1.Count - 1
            VScrollBar2.Value = CountdA1
            GotNo1 = 0
            VScrollBar2.BringToFront()
            Rs = AryFile1(CountdA1)
            Rs2 = Rs

            ' Only a marked file shows "S"; a marked directory or "a.." entry still shows "N".
            If RemoteMarks(CountdA1) = 1 Then
                If Rs2.Substring(0, 1) = "f" Then
                    Rs2 = Rs2 & "S"
                Else
                    Rs2 = Rs2 & "N"
                End If

            Else
                Rs2 = Rs2 & "N"
            End If


            If UpButtomA = 0 Then
                DisPlayNo1(H) = "B^" & Rs2 & "^"

                ' FillerSeqNotext keeps the type letter and name up to and including the first
                ' "^", e.g. "fnotes.txt^".
                FillerSeqNotext = Trim(Rs.Substring(0, Rs.IndexOf("^") + 1))

                EditFillerText1 = Rs


                ' The status shows the 1-based position of the highlighted record, e.g.
                ' "Remote:3/12" when CountdA1 is 2 and row 0 is highlighted. Whatever FillerS3
                ' translates to comes before the colon.
                DisPlayNo1(10) = FillerS3 & ":" & CStr(CountdA1 + 1) & "/" & CStr(AryFile1.Count)
                Rs1 = Trim(Rs.Substring(0, Rs.IndexOf("^")))
            Else
                DisPlayNo1(H) = "W^" & Rs2 & "^"

            End If


        Else
            GotNo1 = 1
            VScrollBar2.Maximum = 0
            VScrollBar2.Value = CountdA1
            GotNo1 = 0
            VScrollBar2.BringToFront()
            Rs = ""
            DisPlayNo1(H) = ""

            FillerSeqNotext = ""

            EditFillerText1 = Rs


            DisPlayNo1(10) = FillerS3 & ":" & "0/" & CStr(AryFile1.Count)
        End If

        H = 1

        Do


            ' Rows past the end of the list stay empty strings, e.g. only rows 0 to 2 are filled
            ' when CountdA1 + 3 equals the record count.
            If CountdA1 + H < AryFile1.Count Then
                Rs = ""
                Rs1 = ""
                Rs2 = ""
                DisPlayNo1(H) = ""

                Rs = AryFile1(CountdA1 + H)
                ii4 = Rs.IndexOf("^")

                Rs1 = Trim(Rs.Substring(0, Rs.IndexOf("^")))
                Rs2 = Trim(Rs.Substring(0, Rs.IndexOf("^")))

                Rs2 = Rs

                If RemoteMarks(CountdA1 + H) = 1 Then
                    If Rs2.Substring(0, 1) = "f" Then
                        Rs2 = Rs2 & "S"
                    Else
                        Rs2 = Rs2 & "N"
                    End If

                Else
                    Rs2 = Rs2 & "N"
                End If

                If H = UpButtomA Then

                    DisPlayNo1(H) = "B^" & Rs2 & "^"

                    FillerSeqNotext = Trim(Rs.Substring(0, Rs.IndexOf("^") + 1))

                    EditFillerText1 = Rs


                    DisPlayNo1(10) = FillerS3 & ":" & CStr(CountdA1 + 1 + UpButtomA) & "/" & CStr(AryFile1.Count)
                    Rs1 = Trim(Rs.Substring(0, Rs.IndexOf("^")))
                Else
                    DisPlayNo1(H) = "W^" & Rs2 & "^"

                End If
            End If
            H = H + 1
        Loop Until H > 5

        Upbot = 0
        w = 0
        H = 0

        DataDrawNo1(H) = New DataDraw2(H)
        DataDrawNo1(H).setLocation(0)
        L2 = Graphics.FromImage(Bmp2)
        DataDrawNo1(H).draw(L2)
        PictureBox2.Image = Bmp2

        ' The row just highlighted is remembered so the next click can pass it as Hz1 together
        ' with the new row in Hz2.
        UpButtomA1 = UpButtomA

        L2.Dispose()
    End Sub


    ''' <summary>
    ''' Toggles the mark on the clicked row and makes it the highlighted row. Clicking a directory
    ''' opens it, and clicking "a.." opens the parent. Any exception, including one from the FTP
    ''' calls, is reported as a network failure.
    ''' </summary>
    Private Sub PictureBox2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseDown
        Try
            If LineNOC1 = 1 Then
                Exit Sub
            End If
            Dim C3, i, j As Integer
            Dim S1, S2, S3 As String
            Dim D1 As ArrayList
            ' Rows start 20 pixels down and are about 18 pixels tall. e.Y = 60 gives Int(40 * 1.06
            ' / 19) = Int(2.23) = row 2. Out-of-range rows are clamped to 0 to 5.
            C3 = e.Y - 20
            i = Int(C3 * 1.06 / 19)
            ' Int floors, so any negative e.X gives j = -1 and the click is ignored.
            j = Int(e.X * 1.06 / 448)
            If j < 0 Then
                Exit Sub
            End If

            If i < 0 Then
                i = 0
            End If
            If i >= 6 Then
                i = 5
            End If

            ' Clicks on empty rows below the last record do nothing.
            If CountdA1 + i < AryFile1.Count Then
                UpButtomA = i
                If RemoteMarks(CountdA1 + UpButtomA) = 0 Then

                    RemoteMarks(CountdA1 + UpButtomA) = 1

                Else
                    RemoteMarks(CountdA1 + UpButtomA) = 0
                End If

                S2 = DisPlayNo1(i)
                D1 = New ArrayList
                Dim strFile As String
                Dim aryTemp() As String

                Dim strFull As String
                Dim strFileType As String
                Dim strupdat, strupdat2 As String
                Dim bFileName() As Byte
                Dim S5 As String
                Dim Tot1 As Integer

                ' The row text "B^<type><name>^<date>^<size>^<dir>^<mark>^" splits so that D1(1)
                ' is the type letter plus name and D1(4) is the directory the entry was listed
                ' from.
                Tot1 = Encoding.UTF8.GetBytes(S2).Length
                ReDim bFileName(Tot1)
                bFileName = Encoding.UTF8.GetBytes(S2)
                D1 = SplitFields(bFileName, 2)
                strupdat = D1(1)
                If strupdat.Substring(0, 1) = "d" Then


                    ' Before navigating, the new highlight is drawn and shown for 200 ms, because
                    ' the listing replaces the pane afterwards.
                    Hz1 = UpButtomA1
                    Hz2 = UpButtomA
                    LineNOa1 = 2
                    DrawRemotePane()
                    PictureBox2.Refresh()
                    System.Threading.Thread.Sleep(200)


                    strupdat2 = D1(4)
                    ' A child path is joined with a single backslash: root "\" with "docs" gives
                    ' "\docs", and "\pub" with "docs" gives "\pub\docs".
                    If strupdat2 = "\" Then
                        strupdat2 = strupdat2 & strupdat.Substring(1)
                    Else
                        strupdat2 = strupdat2 & "\" & strupdat.Substring(1)
                    End If
                    strupdat2 = strupdat2.Replace(vbCr, "")
                    ' After the new listing, the same reset as in MenuItem18_Click applies,
                    ' including fresh marks, so marks never carry over between directories.
                    OpenRemoteDir(strupdat2, strupdat.Substring(1))
                    AryFile1.Sort()
                    ReDim RemoteMarks(AryFile1.Count - 1)
                    DataLong = 0
                    UpButtomA = 0
                    CountdA1 = 0
                    DataSeqNo = 0

                    Bmp2 = Nothing
                    Bmp2 = New Bitmap(448, 128)
                    LineNOa1 = 1
                ElseIf strupdat.Substring(0, 1) = "a" Then


                    Hz1 = UpButtomA1
                    Hz2 = UpButtomA
                    LineNOa1 = 2
                    DrawRemotePane()
                    PictureBox2.Refresh()
                    System.Threading.Thread.Sleep(200)


                    strupdat2 = D1(4)
                    ' The parent is the text before the last backslash: "\pub\docs" gives "\pub",
                    ' and "\pub" (backslash at index 0) gives the root "\".
                    j = strupdat2.LastIndexOf("\")
                    If j = 0 Then
                        strupdat2 = "\"
                    Else
                        strupdat2 = strupdat2.Substring(0, j)
                    End If
                    strupdat2 = strupdat2.Replace(vbCr, "")
                    OpenRemoteDir(strupdat2, "..")
                    AryFile1.Sort()
                    ReDim RemoteMarks(AryFile1.Count - 1)
                    DataLong = 0
                    UpButtomA = 0
                    CountdA1 = 0
                    DataSeqNo = 0

                    Bmp2 = Nothing
                    Bmp2 = New Bitmap(448, 128)
                    LineNOa1 = 1

                Else

                    ' For a file, only its mark toggles, and the pane is redrawn from the old and
                    ' new highlighted rows.
                    Hz1 = UpButtomA1
                    Hz2 = UpButtomA
                    LineNOa1 = 2

                End If

                DrawRemotePane()


            End If

        Catch ex As Exception
            HideWaitCursor()

            Filler = Translate("Network connect fail", LanguageCode)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Scrolling makes the scrollbar value the first visible record, unless DrawRemotePane is
    ''' setting the scrollbar itself (GotNo1 = 1).
    ''' </summary>
    Private Sub VScrollBar2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar2.ValueChanged
        If GotNo1 = 0 Then
            CountdA1 = VScrollBar2.Value
            LineNOa1 = 1
            DrawRemotePane()
        End If
    End Sub
#End Region

End Class
