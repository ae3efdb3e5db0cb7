' Handles several screens of the client form: the language menu, a file preview, the about and
' translation-file panels, product registration, saving the last-used settings on exit, and the
' lists of saved IP addresses, user IDs and passwords. Screens are swapped by hiding one panel,
' showing another at (0,0) and replacing Me.Menu. The shared field OpenedBy tells the common Done
' handler which panel and menu to return to. Saved data lives in small UTF-8 text files under
' OpenDataDirTemp whose fields end in "^" or ",", and SplitFields turns their bytes back into
' strings. The preview path is built from "^"-separated records in AryFile and EditFillerText, and
' LoadPreviewBitmap scales the image into a 240 by 264 area.
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices

Imports System.Drawing.drawing2d
Imports OpenNETCF.Net.Ftp

Imports DalderixPhotoDll.MBinaryFile
Imports System.Net.Sockets

Partial Public Class DalderixClient
    Inherits System.Windows.Forms.Form

#Region "Show Language"
    ''' <summary>
    ''' Checks the menu item for the given code and relabels the language items in that language.
    ''' The other captions are translated with the LanguageCode field rather than the Language
    ''' argument, so they follow LanguageCode even if the two differ. A code outside the nine listed
    ''' leaves the language items' text unchanged, and the Select below checks none of them.
    ''' </summary>
    Public Function ShowLanguage(ByVal Language As String)
        ' Clears earlier check marks first, so the Select below only has to set the new one.
        UncheckLanguages()
        Select Case Language
            Case "(E)"
                MenuItem55.Checked = True
            Case "(F)"
                MenuItem56.Checked = True
            Case "(G)"
                MenuItem57.Checked = True
            Case "(I)"
                MenuItem58.Checked = True
            Case "(S)"
                MenuItem59.Checked = True
            Case "(P)"
                MenuItem60.Checked = True
            Case "(J)"
                MenuItem61.Checked = True
            Case "(T)"
                MenuItem62.Checked = True
            Case "(C)"
                MenuItem63.Checked = True
        End Select

        MenuItem1.Text = Translate("Done", LanguageCode)
        MenuItem2.Text = Translate("Menu", LanguageCode)
        MenuItem18.Text = Translate("Connect", LanguageCode)
        MenuItem15.Text = Translate("About", LanguageCode)
        MenuItem53.Text = Translate("Language", LanguageCode)
        MenuItem21.Text = Translate("Register", LanguageCode)
        MenuItem4.Text = Translate("Run Server", LanguageCode)

        Label1.Text = Translate("Ip Address", LanguageCode)
        Label2.Text = Translate("Port", LanguageCode)
        Label3.Text = Translate("User ID", LanguageCode)
        Label4.Text = Translate("Pass Word", LanguageCode)
        MessageTitle = Translate("Information", LanguageCode)

        ' Each language name is written in the chosen language itself, e.g. with "(G)" the French
        ' item reads "Französisch".
        Select Case Language
            Case "(E)"
                MenuItem55.Text = "English"
                MenuItem56.Text = "French"
                MenuItem57.Text = "German"
                MenuItem58.Text = "Italian"
                MenuItem59.Text = "Spanish"
                MenuItem60.Text = "Portuguese"
                MenuItem61.Text = "Japanese"
                MenuItem62.Text = "Chinese(Traditional)"
                MenuItem63.Text = "Chinese(Simplified)"
            Case "(F)"
                MenuItem55.Text = "anglais"
                MenuItem56.Text = "français"
                MenuItem57.Text = "allemand"
                MenuItem58.Text = "italien"
                MenuItem59.Text = "espagnol"
                MenuItem60.Text = "portugais"
                MenuItem61.Text = "japonais"
                MenuItem62.Text = "chinois(traditionnel)"
                MenuItem63.Text = "chinois(simplifié)"
            Case "(G)"
                MenuItem55.Text = "Englisch"
                MenuItem56.Text = "Französisch"
                MenuItem57.Text = "Deutsch"
                MenuItem58.Text = "Italienisch"
                MenuItem59.Text = "Spanisch"
                MenuItem60.Text = "Portugiesisch"
                MenuItem61.Text = "Japanisch"
                MenuItem62.Text = "Chinesisch(traditionell)"
                MenuItem63.Text = "Chinesisch(vereinfacht)"
            Case "(I)"
                MenuItem55.Text = "Inglese"
                MenuItem56.Text = "Francese"
                MenuItem57.Text = "Tedesco"
                MenuItem58.Text = "Italiano"
                MenuItem59.Text = "Spagnolo"
                MenuItem60.Text = "Portoghese"
                MenuItem61.Text = "Giapponese"
                MenuItem62.Text = "Cinese(tradizionale)"
                MenuItem63.Text = "Cinese(semplificato)"
            Case "(S)"
                MenuItem55.Text = "inglés"
                MenuItem56.Text = "francés"
                MenuItem57.Text = "alemán"
                MenuItem58.Text = "italiano"
                MenuItem59.Text = "español"
                MenuItem60.Text = "portugués"
                MenuItem61.Text = "japonés"
                MenuItem62.Text = "chino(tradicional)"
                MenuItem63.Text = "chino(simplificado)"
            Case "(P)"
                MenuItem55.Text = "Inglês"
                MenuItem56.Text = "Francês"
                MenuItem57.Text = "Alemão"
                MenuItem58.Text = "Italiano"
                MenuItem59.Text = "Espanhol"
                MenuItem60.Text = "Português"
                MenuItem61.Text = "Japonês"
                MenuItem62.Text = "Chinês(Tradicional)"
                MenuItem63.Text = "Chinês (Simplificado)"
            Case "(J)"
                MenuItem55.Text = "英語(English)"
                MenuItem56.Text = "フランス語"
                MenuItem57.Text = "ドイツ語"
                MenuItem58.Text = "イタリア語"
                MenuItem59.Text = "スペイン語"
                MenuItem60.Text = "ポルトガル語"
                MenuItem61.Text = "日本語"
                MenuItem62.Text = "中国語（繁体）"
                MenuItem63.Text = "中国語（簡体）"
            Case "(T)"
                MenuItem55.Text = "英文(English)"
                MenuItem56.Text = "法文"
                MenuItem57.Text = "德文"
                MenuItem58.Text = "義大利文"
                MenuItem59.Text = "西班牙文"
                MenuItem60.Text = "葡萄牙文"
                MenuItem61.Text = "日文"
                MenuItem62.Text = "繁體中文"
                MenuItem63.Text = "簡體中文"
            Case "(C)"
                MenuItem55.Text = "英文(English)"
                MenuItem56.Text = "法文"
                MenuItem57.Text = "德文"
                MenuItem58.Text = "意大利语"
                MenuItem59.Text = "西班牙文"
                MenuItem60.Text = "葡萄牙语"
                MenuItem61.Text = "日文"
                MenuItem62.Text = "繁体中文"
                MenuItem63.Text = "简体中文"
        End Select

    End Function

#End Region

#Region "View File"
    ''' <summary>
    ''' Opens the file selected on Panel2. The folder comes from the first record of AryFile and the
    ''' file name from EditFillerText, and the extension decides whether the file is shown as a
    ''' picture, shown as text, or started through the shell. Any exception inside, including a
    ''' record with too few fields, ends in the "Cannot open file" message.
    ''' </summary>
    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        ShowWaitCursor()
        Try
            Dim stWhole As String = AryFile(0)
            ' A first character of "a" marks a record whose fourth field is used as the folder; an
            ' empty AryFile(0) makes Substring throw and goes to the Catch.
            Dim stFirst As String = stWhole.Substring(0, 1)
            Dim els As New ArrayList
            Dim intLength1 As Integer = System.Text.Encoding.UTF8.GetBytes(stWhole).Length
            Dim inByte(intLength1) As Byte
            inByte = System.Text.Encoding.UTF8.GetBytes(stWhole)
            ' Splitting at "^" bytes keeps multibyte UTF-8 characters whole, since no byte of such
            ' a character equals the ASCII caret.
            els = SplitFields(inByte, 2)
            If stFirst = "a" Then
                ' The record needs at least four "^"-terminated fields, or els(3) throws.
                stWhole = els(3)
            Else
                stWhole = ""
            End If
            els.Clear()
            ShowWaitCursor()
            Dim intx1 As Integer = 0
            Dim stEdit As String = EditFillerText
            Dim intLength As Integer
            Dim liSends As New ArrayList
            intLength = System.Text.Encoding.UTF8.GetBytes(stEdit).Length
            Dim inByteS(intLength) As Byte
            inByteS = System.Text.Encoding.UTF8.GetBytes(stEdit)
            liSends = SplitFields(inByteS, 2)
            ' Only the first field is used. When it starts with "f", the remainder is appended
            ' after a backslash, e.g. folder "\My Documents" and field "fa.txt" give "\My
            ' Documents\a.txt".
            stEdit = liSends(0)
            stFirst = stEdit.Substring(0, 1)
            If stFirst = "f" Then
                Dim stSecond As String = stEdit.Substring(1)
                stWhole = stWhole & "\" & stSecond
                intx1 += 1
            End If
            ' intx1 stays 0 when the field did not start with "f", so there is no file name to
            ' open.
            If intx1 = 0 Then
                HideWaitCursor()
                Filler = Translate("File not found", LanguageCode) & "(" & Translate("Unseleted", LanguageCode) & ")"
                MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
                Exit Sub
            End If
            Dim st1 As String = stWhole
            ' The extension text is matched anywhere after the first character of the path, not
            ' only at its end, and image types are tested before text types.
            If st1.ToLower.IndexOf(".jpg") > 0 Or st1.ToLower.IndexOf(".bmp") > 0 Or st1.ToLower.IndexOf(".png") > 0 Or st1.ToLower.IndexOf(".2bp") > 0 Or st1.ToLower.IndexOf(".gif") > 0 Then
                TextBox6.Visible = False
                PictureBox4.Visible = True
                ' The previous image is disposed first because each preview creates a new Bitmap.
                If Not PictureBox4.Image Is Nothing Then PictureBox4.Image.Dispose()
                PictureBox4.Image = LoadPreviewBitmap(PictureBox4.Width, PictureBox4.Height, stWhole)
            ElseIf st1.ToLower.IndexOf(".ini") > 0 Or st1.ToLower.IndexOf(".csv") > 0 Or st1.ToLower.IndexOf(".cfg") > 0 Or st1.ToLower.IndexOf(".log") > 0 Or st1.ToLower.IndexOf(".txt") > 0 Then
                TextBox6.Visible = True
                PictureBox4.Visible = False
                ' Text files are read with the device's default code page, not UTF-8.
                Dim sR As New StreamReader(st1, System.Text.Encoding.Default)
                TextBox6.Text = sR.ReadToEnd.ToString()
                sR.Close()
            Else
                ' Other file types are started through OpenNETCF's Process.Start, and the code
                ' below still switches to Panel5.
                OpenNETCF.Diagnostics.Process.Start(st1)
            End If

            HideWaitCursor()
            Panel5.Location = New Point(0, 0)
            Panel5.Visible = True
            MenuItem16.Text = Translate("Done", LanguageCode)
            Panel2.Visible = False
            ' OpenedBy = 8 tells MenuItem16 to return to Panel2 and MainMenu4 instead of the main
            ' panel.
            OpenedBy = 8
            Me.Menu = Me.MainMenu5
        Catch ex As Exception
            HideWaitCursor()
            Filler = Translate("Cannot open file", LanguageCode)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
        End Try
    End Sub

#End Region

#Region "Load Bitmap"
    'loadBitmap
    Public Function LoadPreviewBitmap(ByVal width As Integer, ByVal height As Integer, ByVal s1 As String) _
     As System.Drawing.Bitmap
        ' Returns a copy of the image scaled to fit 240 by 264 pixels with its aspect ratio kept.
        ' As a side effect it resizes PictureBox4 to that size and centres it in the 240 by 264
        ' area. The caller owns the returned Bitmap.
        Dim bgImage As Bitmap
        ' The source stream is closed as soon as the Bitmap has been built from it.
        Using fs = New System.IO.FileStream(s1, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            bgImage = New Bitmap(fs)
        End Using

        Dim gr As Graphics
        Dim i1 As Single
        Dim i2 As Single
        ' i1 fits the width to 240 and i2 fits the height to 264.
        i1 = CSng(240 / bgImage.Width)
        i2 = CSng(264 / bgImage.Height)
        Dim iXX As Single
        iXX = CSng(bgImage.Height * i1)
        ' If scaling by width would make the height exceed 264, the height factor is used. A
        ' 480x640 image gives i1 = 0.5 and height 320 > 264, so iXX = 264/640 = 0.4125 and the
        ' result is 198x264. An 800x400 image keeps i1 = 0.3 and becomes 240x120. Smaller images
        ' are scaled up, e.g. 100x100 becomes 240x240.
        If iXX > 264 Then
            iXX = i2
        Else
            iXX = i1
        End If

        Dim bmp As New Bitmap(CType(bgImage.Width * iXX, Integer), CType(bgImage.Height * iXX, Integer))
        gr = Graphics.FromImage(bmp)

        Dim r1 As Rectangle
        r1 = New Rectangle(0, 0, CType(bgImage.Width * iXX, Integer), CType(bgImage.Height * iXX, Integer))
        Dim r2 As Rectangle
        r2 = New Rectangle(0, 0, bgImage.Width, bgImage.Height)
        ' Drawing the whole source rectangle r2 into the smaller or larger rectangle r1 performs
        ' the resize.
        gr.DrawImage(bgImage, r1, r2, GraphicsUnit.Pixel)

        Dim si1 As New Size
        Dim pnt As New Point
        si1.Height = CType(bgImage.Height * iXX, Integer)
        si1.Width = CType(bgImage.Width * iXX, Integer)
        PictureBox4.Size = si1
        ' Centres the box: for 198x264 the location is (21, 0), and for 240x120 it is (0, 72).
        pnt.X = CType(((240 - PictureBox4.Width) / 2), Integer)
        pnt.Y = CType(((264 - PictureBox4.Height) / 2), Integer)
        PictureBox4.Location = pnt

        ' Only the Graphics and the source image are disposed; bmp goes back to the caller.
        gr.Dispose()
        bgImage.Dispose()

        Return bmp

    End Function

#End Region

#Region "About and Done"
    ''' <summary>
    ''' Shows the about panel. OpenedBy = 15 makes the Done handler return to Panel1 and MainMenu1.
    ''' </summary>
    Private Sub MenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem15.Click
        PanelP2.Location = New Point(0, 0)
        PanelP2.Visible = True
        MenuItem16.Text = Translate("Done", LanguageCode)
        Panel1.Visible = False
        OpenedBy = 15
        Me.Menu = Me.MainMenu5
    End Sub

    ''' <summary>
    ''' Shared "Done" handler for the about, translation-file and preview panels. OpenedBy records which
    ''' screen opened the panel, and only 8 (the preview) returns to Panel2.
    ''' </summary>
    Private Sub MenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem16.Click
        ' All three panels that use this Done item are hidden whichever one was open, so only the
        ' return target depends on OpenedBy.
        PanelP2.Visible = False
        Panel3.Visible = False
        Panel5.Visible = False
        If OpenedBy = 8 Then
            Panel2.Visible = True
            Menu = MainMenu4
        Else
            Panel1.Visible = True
            Menu = MainMenu1
        End If
    End Sub
#End Region

#Region "Translation File"
    ''' <summary>
    ''' Shows where the translation text file is kept. OpenedBy = 17 sends "Done" back to the main
    ''' panel.
    ''' </summary>
    Private Sub MenuItem17_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem17.Click
        Panel1.Visible = False
        ' Shows the folder and a fixed file name without checking that the file exists.
        Label11.Text = "Folder: " & OpenDataDirData
        Label19.Text = "File: DalderixFTPTranslate.txt"
        Panel3.Location = New Point(0, 0)
        Panel3.Visible = True
        MenuItem16.Text = Translate("Done", LanguageCode)
        OpenedBy = 17
        Menu = Me.MainMenu5
        Label11.Focus()
    End Sub
#End Region

#Region "Register"
    ''' <summary>
    ''' Opens the registration panel. Label7 shows the first line of PurchaseEmail.txt, which is
    ''' created with a default line the first time.
    ''' </summary>
    Private Sub MenuItem21_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem21.Click
        Dim Dirtemp1 As String = OpenDataDirTemp & "\PurchaseEmail.txt"
        ' Only a missing file is written, so a file that already exists is kept as it is.
        If File.Exists(Dirtemp1) = False Then
            Dim sw1 As New StreamWriter(Dirtemp1, False, System.Text.Encoding.UTF8)
            sw1.WriteLine("www.dalderix.example")
            sw1.Close()
        End If

        Dim sr1 As New StreamReader(Dirtemp1, System.Text.Encoding.UTF8)
        FillerSt = sr1.ReadLine.ToString
        sr1.Close()
        Label7.Text = FillerSt
        Label6.Text = Translate("Pocket Pc ID", LanguageCode)
        PanelP1.Location = New Point(0, 0)
        PanelP1.Visible = True
        MenuItem7.Text = Translate("Done", LanguageCode)
        MenuItem9.Text = Translate("Submit", LanguageCode)
        Panel1.Visible = False
        Menu = MainMenu3
        TextBox15.Focus()
    End Sub

    ''' <summary>
    ''' Leaves the registration panel for the main screen without checking or storing anything.
    ''' </summary>
    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        PanelP1.Visible = False
        Panel1.Visible = True
        Menu = MainMenu1
        TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Checks the 10-digit key typed in TextBox15 against one derived from the first eight
    ''' characters of TextBox5. On a match it stores the key and today's date in the registry and
    ''' exits the application. Each validation failure shows a message and returns.
    ''' </summary>
    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        Dim ilPC(20) As Integer
        Dim FillerRC As Long
        ' Line breaks are removed first, so a pasted key with a trailing newline still counts as
        ' 10 digits.
        TextBox15.Text = TextBox15.Text.Replace(Chr(13) & Chr(10), "")
        FillerMeText = Me.Text
        Dim MeTempText, Filler1 As String
        Dim Filler As Integer
        Dim LY10, LY11, LY12, LY13, LY14 As Long
        Dim ohSeq, lhSeq, hhSeq, ohSeq1, lhSeq1, hhSeq1, FillRegText, y2000ohSeq, y2000lhSeq, y2000hhSeq, y2000ohSeq1, y2000lhSeq1, y2000hhSeq1, CYM As String
        Dim FillerCYM As Integer = 1
        Dim FillerText1 As String = TextBox15.Text
        ' Any character outside "0" to "9" rejects the key before the length check.
        For LY14 = 0 To FillerText1.Length - 1
            Filler = Asc(FillerText1.Substring(LY14, 1))
            If Filler < Asc("0") Or Filler > Asc("9") Then
                Filler1 = Translate("Only numeric character", LanguageCode)
                MsgBox(Filler1, MsgBoxStyle.OkOnly, MessageTitle)
                Exit Sub
            End If
        Next LY14
        If FillerText1.Length <> 10 Then
            Filler1 = Translate("Only 10 numerics", LanguageCode)
            MsgBox(Filler1, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If
        FillerRC = 0
        FillRegText = TextBox15.Text
        ' A key equal to OverSeqno is rejected as already used.
        If FillRegText = OverSeqno Then
            Filler1 = Translate("the registration key was used", LanguageCode)
            MsgBox(Filler1, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If
        FillerRC = 0
        LY13 = 0
        LY10 = 0
        ' Reads characters 0 to 7 of TextBox5, so it must hold at least eight characters. Each
        ' character code plus 12 is split into its first digit (ohSeq) and second digit (lhSeq),
        ' and the values are summed into LY13. For "A" (65) the value 77 adds "7" to both strings.
        Do
            LY11 = Asc(TextBox5.Text.Substring(LY10, 1)) + 12
            ohSeq += LY11.ToString.Substring(0, 1)
            lhSeq += LY11.ToString.Substring(1, 1)
            LY13 = LY13 + LY11
            LY10 += 1
        Loop Until LY10 > 7
        hhSeq = ""
        hhSeq1 = ""
        ' Each later stage takes the character code of every digit in the previous string, plus 9
        ' in this stage only, and again splits it into first and second digits, producing more
        ' eight-digit strings.
        For LY14 = 0 To lhSeq.Length - 1
            LY12 = Asc(lhSeq.Substring(LY14, 1)) + 9
            hhSeq += LY12.ToString.Substring(0, 1)
            hhSeq1 += LY12.ToString.Substring(1, 1)
        Next LY14
        y2000ohSeq = ""
        y2000lhSeq = ""
        For LY12 = 0 To hhSeq.Length - 1
            LY14 = Asc(hhSeq.Substring(CType(LY12, Integer), 1))
            y2000ohSeq += LY14.ToString.Substring(0, 1)
            y2000lhSeq += LY14.ToString.Substring(1, 1)
        Next LY12
        y2000hhSeq = ""
        y2000hhSeq1 = ""
        For LY12 = 0 To y2000lhSeq.Length - 1
            LY14 = Asc(y2000lhSeq.Substring(CType(LY12, Integer), 1))
            y2000hhSeq += LY14.ToString.Substring(0, 1)
            y2000hhSeq1 += LY14.ToString.Substring(1, 1)
        Next LY12
        ' The eight digit strings are parsed as numbers and added to the sum, and only the last
        ' eight digits of the total are kept.
        LY13 = LY13 + CLng(ohSeq) + CLng(lhSeq) + CLng(hhSeq) + CLng(hhSeq1) + CLng(y2000ohSeq) + CLng(y2000lhSeq) + CLng(y2000hhSeq) + CLng(y2000hhSeq1)
        FillRegText = LY13.ToString
        If FillRegText.Length > 8 Then
            FillRegText = FillRegText.Substring(FillRegText.Length - 8)
        End If
        LY14 = 0
        LY10 = 0
        ' Adds the eight digits of FillRegText, so LY14 is at most 72.
        Do
            LY14 = LY14 + CInt(FillRegText.Substring(LY10, 1))
            LY10 += 1
        Loop Until LY10 > 7
        ' CYM gets a two-digit prefix: a one-digit sum gets a leading 5 (7 becomes "57"), and a
        ' two-digit sum is used as it is. With eight digits after it, CYM has ten digits.
        If LY14 > 99 Then
            CYM = LY14.ToString.Substring(LY14.ToString.Length - 2)
        ElseIf LY14 < 10 Then
            CYM = "5" & LY14.ToString
        Else
            CYM = LY14.ToString
        End If
        CYM = CYM & FillRegText
        ' ilPC holds the digits one per element; its 21 elements leave room for all ten.
        For LY14 = 0 To CYM.Length - 1
            ilPC(CInt(LY14)) = (CInt(CYM.Substring(LY14, 1)))
        Next LY14
        ' The expected key is those ten digits in a fixed shuffled order, e.g. its first digit is
        ' the second digit of CYM.
        FillRegText = ilPC(1).ToString & ilPC(6).ToString & ilPC(8).ToString & ilPC(4).ToString & ilPC(0).ToString & ilPC(2).ToString & ilPC(5).ToString & ilPC(7).ToString & ilPC(3).ToString & ilPC(9).ToString
        ' Counts the positions where the typed key differs; any difference sets NoReg = 1 and
        ' rejects the key.
        LY14 = 0
        For LY10 = 0 To FillRegText.Length - 1
            If FillRegText.Substring(LY10, 1) <> TextBox15.Text.Substring(CType(LY10, Integer), 1) Then
                LY14 = LY14 + 1
            End If
        Next LY10
        If LY14 > 0 Then
            NoReg = 1
        Else
            NoReg = 0
        End If
        If NoReg = 1 Then
            Filler1 = Translate("Register incorrect", LanguageCode)
            MsgBox(Filler1, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If

        Dim tempV, Seq, FillerX As String
        FillerX = TextBox15.Text
        Try
            ' Seq is today's date as yyyyMMdd with month and day padded to two digits, e.g. month
            ' 3 and day 7 give "0307" after the year.
            If Now.Month > 9 Then
                Seq = Now.Year & Now.Month
            Else
                Seq = Now.Year & "0" & Now.Month
            End If
            If Now.Day > 9 Then
                Seq &= Now.Day
            Else
                Seq &= "0" & Now.Day
            End If
            ' Old key and date values are deleted before the new ones are written, and the subkey
            ' is opened a second time for writing.
            Dim sk1 As OpenNETCF.Win32.RegistryKey
            sk1 = OpenNETCF.Win32.Registry.CurrentUser.CreateSubKey("Software\DalderixFTP\subkey")
            If Not (sk1 Is Nothing) Then
                If Not (sk1.GetValue("key") Is Nothing) Then
                    sk1.DeleteValue("key")
                End If
                If Not (sk1.GetValue("date") Is Nothing) Then
                    sk1.DeleteValue("date")
                End If
                sk1.Close()
            End If
            Dim rk1 As OpenNETCF.Win32.RegistryKey
            rk1 = OpenNETCF.Win32.Registry.CurrentUser.CreateSubKey("Software\DalderixFTP\subkey")
            rk1.SetValue("key", FillerX)
            rk1.SetValue("date", Seq)
            rk1.Close()
            NoReg = 0
            Filler1 = Translate("Register successful", LanguageCode)
            MsgBox(Filler1, MsgBoxStyle.OkOnly, MessageTitle)
            ' The application closes after a successful registration.
            Application.Exit()
        Catch ex As Exception
            ' A registry failure clears the typed key and is reported as an incorrect key.
            TextBox15.Text = ""
            Filler1 = Translate("Register incorrect", LanguageCode)
            MsgBox(Filler1, MsgBoxStyle.OkOnly, MessageTitle)
        End Try

    End Sub
#End Region

#Region "Save Last"
    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        ' Saves the language code and the four connection fields to text files, then exits the
        ' application.
        Dim sw1 As New StreamWriter(OpenDataDirTemp & "\DalderixFTPClentSetLang.txt", False, System.Text.Encoding.UTF8)
        sw1.WriteLine(LanguageCode)
        sw1.Close()

        sw1 = New StreamWriter(OpenDataDirTemp & "\DalderixFTPClentScreenset.txt", False, System.Text.Encoding.UTF8)
        ' Every field, including the last, is followed by "^". SplitFields only returns a field
        ' when it reaches the next delimiter, and a "^" typed inside a field would shift the
        ' fields after it.
        Dim TX8 = TextBox1.Text & "^"
        TX8 = TX8 & TextBox2.Text & "^"
        TX8 = TX8 & TextBox3.Text & "^"
        TX8 = TX8 & TextBox4.Text & "^"
        sw1.WriteLine(TX8)
        sw1.Close()

        System.Windows.Forms.Application.Exit()
    End Sub

#End Region

#Region "Split Fields"
    ''' <summary>
    ''' Splits the bytes into fields at each separator
    ''' </summary>
    ''' <param name="list">Bytes' list</param>
    ''' <param name="Separator">1: ",", 2: "^"</param>
    ''' <returns>string arraylist</returns>
    Public Function SplitFields(ByVal list() As Byte, ByVal Separator As Short) As ArrayList
        ' Copies bytes into bytTemp until a separator byte, then decodes the collected bytes as
        ' UTF-8 and adds them as one field; two separators in a row give an empty string. Bytes
        ' after the last separator are never added, e.g. "a^^b" yields "a" and "" only, while
        ' "a^^b^" also yields "b". bytTemp has one more byte than the input, so even a field as
        ' long as the whole input fits.
        Dim ilEnd As Integer
        Dim intx1 As Integer
        Dim intx2 As Integer
        Dim st1 As String
        Dim bytAddr(1) As Byte
        Dim intx3 As Integer
        intx3 = list.Length
        Dim bytTemp(intx3) As Byte
        SplitFields = New ArrayList
        If Separator = 1 Then
            bytAddr = System.Text.Encoding.UTF8.GetBytes(",")
        ElseIf Separator = 2 Then
            bytAddr = System.Text.Encoding.UTF8.GetBytes("^")
        End If
        ilEnd = 0
        For intx1 = 0 To list.Length - 1
            ' Only the first byte of the separator is compared, which suffices because both
            ' separators are single ASCII bytes.
            If list(intx1) = bytAddr(0) Then
                If ilEnd = 0 Then
                    st1 = ""
                    SplitFields.Add(st1)
                Else
                    st1 = System.Text.Encoding.UTF8.GetString(bytTemp, 0, ilEnd)
                    SplitFields.Add(st1)
                End If
                ilEnd = 0
            Else
                bytTemp(ilEnd) = list(intx1)
                ilEnd = ilEnd + 1
            End If
        Next
    End Function

#End Region

#Region "Saved-Value Lists"
    ''' <summary>
    ''' SavedValuesFor is set before ShowSavedValues is called. The value 101 goes with the IP address file, 103
    ''' with the user ID file and 104 with the password file, and the Enter-key handlers below use
    ''' the same pairs.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim LIPData As String
        Dim LsubIniData As String
        SavedValuesFor = 101
        LIPData = OpenDataDirTemp & "\ClientIPAddressData.txt"
        LsubIniData = "IPAddress"
        ShowSavedValues(LIPData, LsubIniData)
    End Sub

    ''' <summary>
    ''' Same as Button1, for the user ID list.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim LIPData As String
        Dim LsubIniData As String
        SavedValuesFor = 103
        LIPData = OpenDataDirTemp & "\ClientUserIDData.txt"
        LsubIniData = "UserID"
        ShowSavedValues(LIPData, LsubIniData)
    End Sub

    ''' <summary>
    ''' Same as Button1, for the password list.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim LIPData As String
        Dim LsubIniData As String
        SavedValuesFor = 104
        LIPData = OpenDataDirTemp & "\ClientPasswordData.txt"
        LsubIniData = "Password"
        ShowSavedValues(LIPData, LsubIniData)
    End Sub

#End Region

#Region "Trigger Enter Key"
    ''' <summary>
    ''' Enter in the IP address box opens the same saved list as Button1, with the same file, key
    ''' and SavedValuesFor value.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Dim LIPData As String
        Dim LsubIniData As String
        If e.KeyCode = Keys.Enter Then
            SavedValuesFor = 101
            LIPData = OpenDataDirTemp & "\ClientIPAddressData.txt"
            LsubIniData = "IPAddress"
            ShowSavedValues(LIPData, LsubIniData)
        End If
    End Sub

    ''' <summary>
    ''' Enter in the user ID box matches Button2.
    ''' </summary>
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Dim LIPData As String
        Dim LsubIniData As String
        If e.KeyCode = Keys.Enter Then
            SavedValuesFor = 103
            LIPData = OpenDataDirTemp & "\ClientUserIDData.txt"
            LsubIniData = "UserID"
            ShowSavedValues(LIPData, LsubIniData)
        End If
    End Sub

    ''' <summary>
    ''' Enter in the password box matches Button3.
    ''' </summary>
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Dim LIPData As String
        Dim LsubIniData As String
        If e.KeyCode = Keys.Enter Then
            SavedValuesFor = 104
            LIPData = OpenDataDirTemp & "\ClientPasswordData.txt"
            LsubIniData = "Password"
            ShowSavedValues(LIPData, LsubIniData)
        End If
    End Sub
#End Region

#Region "Prepare Write text"
    ''' <summary>
    ''' Creates the three saved-value files with default entries, each one only if it is missing, so
    ''' values the user has already saved are kept.
    ''' </summary>
    Public Function WriteIniIP()
        If File.Exists(OpenDataDirTemp & "\ClientIPAddressData.txt") = False Then
            Dim objWriter = New System.IO.StreamWriter(OpenDataDirTemp & "\ClientIPAddressData.txt", False, System.Text.Encoding.UTF8)
            ' The leading comma makes SplitFields return an empty first entry. The trailing
            ' comma is needed for the last entry to be returned at all.
            objWriter.WriteLine(",ftp.microsoft.com,ftp.apple.com,ftp.mfi.com,192.168.1.5,192.168.1.2,194.71.11.70,159.153.197.71,128.252.19.2,")
            objWriter.Close()
        End If

        If File.Exists(OpenDataDirTemp & "\ClientUserIDData.txt") = False Then
            Dim objWriter = New System.IO.StreamWriter(OpenDataDirTemp & "\ClientUserIDData.txt", False, System.Text.Encoding.UTF8)
            ' User IDs and passwords use the same comma-bounded layout as the IP address list.
            objWriter.WriteLine(",admin,anonymous,supervisor,")
            objWriter.Close()
        End If

        If File.Exists(OpenDataDirTemp & "\ClientPasswordData.txt") = False Then
            Dim objWriter = New System.IO.StreamWriter(OpenDataDirTemp & "\ClientPasswordData.txt", False, System.Text.Encoding.UTF8)
            objWriter.WriteLine(",12345,34567,")
            objWriter.Close()
        End If
    End Function
#End Region

End Class
