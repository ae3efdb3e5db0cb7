' Prepares the main FTP client form when it opens. It turns the hardware ID into an
' eight-character device code, creates working folders beside the program, picks a language from a
' saved file or the system's MUI setting, and fills the server boxes from a saved settings line.
' It then reads or creates a registry entry holding a registration key and a start date. It checks
' the key against a value computed from the device code, and sets NoReg and the window title to
' registered, trial or expired. The language menu handlers only change LanguageCode and reapply
' it, and GetDeviceID supplies the raw ID through KernelIoControl.
Imports System.IO
Imports System.Text
Imports DalderixPhotoDll.FileUtilities
Imports DalderixPhotoDll.ImageUtilities
Imports DalderixPhotoDll.StringUtilities
Imports DalderixPhotoDll.ReferenceUtilities
Imports System.Threading.Thread
Imports OpenNETCF
Imports Microsoft.WindowsMobile.Forms
Imports Microsoft.WindowsMobile.Forms.ClipboardExtensions
Imports System.Net.NetworkInformation
Imports System.Reflection


Partial Public Class DalderixClient
    Inherits System.Windows.Forms.Form

#Region "Load"
    ''' <summary>
    ''' The steps run in a fixed order. The device code goes into TextBox5 first because the key
    ''' check later reads its eight characters. The folders are made before the files inside Temp.
    ''' LanguageCode is set before ShowLanguage and the Translate calls that build the title.
    ''' Failures in the device-code and language steps are swallowed, and the defaults stay in
    ''' place.
    ''' </summary>
    Private Sub DalderixClient_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim IDChars(10) As Char
        ' Holds the digits of the expected key, and the check fills ten slots: two check digits
        ' followed by eight more.
        Dim SSSeq1(20) As Integer
        StartSeqNo = 0
        ShowWaitCursor()
        LineNOB1 = 0
        Dim ThisLine As String
        Dim idno As String
        Dim Writer As StreamWriter

        Dim IDCount As Integer = 3
        Dim IDLength As Object
        Dim StrIDLength As Short = 0
        Dim ToActive As Short
        Dim ii As Short
        Dim D1 As Random
        Dim S1 As String


        Dim Reader As StreamReader
        Try
            Dim s As String = GetDeviceID()
            Dim R As Integer
            IDLength = s.Length
            ' Short IDs are padded on the left to eight characters. For example, "ABC" has
            ' IDLength 3, so R runs from 3 to 7 and adds five X's, giving "XXXXXABC".
            If IDLength < 8 Then
                For R = IDLength To 7
                    s = "X" & s
                Next
            End If
            IDLength = s.Length
            ' Substring needs at least 21 characters. A shorter ID throws here, the empty Catch
            ' skips the rest, and TextBox5 keeps its prior text.
            S1 = s.Substring(20, 1)
            ' A 33-character ID with "-" at index 20 has a 20-digit hex preset part and a 12-digit
            ' platform part. In that case, eight characters from inside the preset part are used;
            ' any other shape takes the last eight characters.
            If IDLength = 33 And S1 = "-" Then
                s = s.Substring(10, 8)
            Else
                s = s.Substring(s.Length - 8)
            End If
            TextBox5.Text = s
        Catch ex As Exception
        End Try


        Dim TA As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase
        ' Keeps the folder part of CodeBase with its trailing backslash, so "\Program
        ' Files\App\App.exe" gives "\Program Files\App\".
        OpenDataDir = TA.Substring(0, TA.LastIndexOf("\") + 1)
        ' A CodeBase with no backslash (a file:/// address) leaves the current folder, named ".\" so
        ' that File.Exists takes the paths built on it.
        If OpenDataDir = "" Then OpenDataDir = ".\"

        OpenDataDirTemp = OpenDataDir & "Temp"
        ' Each subfolder is made only when it is missing, so later starts reuse what the first run
        ' created.
        If Not Directory.Exists(OpenDataDirTemp) Then
            Directory.CreateDirectory(OpenDataDirTemp)
        End If

        OpenDataDirTracking = OpenDataDir & "Tracking"
        If Not Directory.Exists(OpenDataDirTracking) Then
            Directory.CreateDirectory(OpenDataDirTracking)
        End If

        OpenDataDirServer = OpenDataDir & "Server"
        If Not Directory.Exists(OpenDataDirServer) Then
            Directory.CreateDirectory(OpenDataDirServer)
        End If

        OpenDataDirData = OpenDataDir & "Data"
        If Not Directory.Exists(OpenDataDirData) Then
            Directory.CreateDirectory(OpenDataDirData)
        End If

        FillerDir = OpenDataDirTemp
        Try
            ' The language file is written only when absent, so the language found on the first
            ' run sticks. Menu choices made later do not change this file.
            If Not File.Exists(OpenDataDirTemp & "\DalderixFTPClentSetLang.txt") Then
                Writer = New StreamWriter(OpenDataDirTemp & "\DalderixFTPClentSetLang.txt", False, System.Text.Encoding.UTF8)
                Dim RegKey As OpenNETCF.Win32.RegistryKey
                RegKey = OpenNETCF.Win32.Registry.LocalMachine.OpenSubKey("MUI", False)
                If RegKey Is Nothing Then
                    Writer.WriteLine("(E)")
                Else
                    Dim SysLang As String
                    Try
                        ' A missing SysLang value makes ToString fail, and the inner Catch writes
                        ' the default "(E)".
                        SysLang = RegKey.GetValue("SysLang").ToString
                        ' Two system values each map to "(T)" and two to "(P)". Any value not
                        ' listed gets "(E)".
                        Select Case SysLang
                            Case Is = "1028"
                                Writer.WriteLine("(T)")
                            Case Is = "3076"
                                Writer.WriteLine("(T)")
                            Case Is = "2052"
                                Writer.WriteLine("(C)")
                            Case Is = "1041"
                                Writer.WriteLine("(J)")
                            Case Is = "1031"
                                Writer.WriteLine("(G)")
                            Case Is = "1034"
                                Writer.WriteLine("(S)")
                            Case Is = "1036"
                                Writer.WriteLine("(F)")
                            Case Is = "2070"
                                Writer.WriteLine("(P)")
                            Case Is = "1046"
                                Writer.WriteLine("(P)")
                            Case Is = "1040"
                                Writer.WriteLine("(I)")
                            Case Else
                                Writer.WriteLine("(E)")
                        End Select

                    Catch ex As Exception
                        Writer.WriteLine("(E)")

                    End Try
                End If
                ' The writer must be closed before the same file is opened for reading just below.
                Writer.Close()
            End If
            Dim Reader2 As StreamReader
            Reader2 = New StreamReader(OpenDataDirTemp & "\DalderixFTPClentSetLang.txt", System.Text.Encoding.UTF8)
            ' An empty file makes ReadLine return Nothing, so ToString throws, and LanguageCode keeps
            ' whatever value it already had.
            LanguageCode = Reader2.ReadLine.ToString
            Reader2.Close()
        Catch ex As Exception
        End Try

        ' The default settings line holds four fields, each followed by Chr(94) ("^"), and they
        ' are split apart below in the same order.
        If Not File.Exists(OpenDataDirTemp & "\DalderixFTPClentScreenset.txt") Then
            Writer = New StreamWriter(OpenDataDirTemp & "\DalderixFTPClentScreenset.txt", False, System.Text.Encoding.UTF8)
            Writer.WriteLine("192.168.1.2" + Chr(94) + "21" + Chr(94) + "anonymous" + Chr(94) + "12345" + Chr(94))
            Writer.Close()
        End If
        Reader = New StreamReader(OpenDataDirTemp & "\DalderixFTPClentScreenset.txt", System.Text.Encoding.UTF8)
        ' This read is outside any Try. An empty settings file makes ReadLine return Nothing,
        ' ToString throws, and the exception leaves Load.
        ThisLine = Reader.ReadLine.ToString
        Reader.Close()
        Dim List1 As New ArrayList
        ' Data2 is sized from the byte count, but the next line replaces it with the array
        ' GetBytes returns.
        ToActive = System.Text.Encoding.UTF8.GetBytes(ThisLine).Length
        Dim Data2(ToActive) As Byte
        Data2 = System.Text.Encoding.UTF8.GetBytes(ThisLine)
        List1 = SplitFields(Data2, 2)
        ' The fields go in order to TextBox1 through TextBox4. Fields beyond the fourth are
        ' ignored, and if there are fewer fields, the remaining boxes keep their text.
        For ii = 0 To List1.Count - 1
            Select Case ii
                Case 0
                    TextBox1.Text = List1.Item(ii)
                Case 1
                    TextBox2.Text = List1.Item(ii)
                Case 2
                    TextBox3.Text = List1.Item(ii)
                Case 3
                    TextBox4.Text = List1.Item(ii)
            End Select
        Next
        List1.Clear()
        D1 = New Random

        ShowLanguage(LanguageCode)
        Dim RegKey1 As OpenNETCF.Win32.RegistryKey
        Try
            ' The entry holds "key", the entered registration key, and "date", the trial start
            ' date as yyyymmdd.
            RegKey1 = OpenNETCF.Win32.Registry.CurrentUser.OpenSubKey("Software\DalderixFTP\subkey", False)
            If RegKey1 Is Nothing Then
                ' Builds yyyymmdd with zero-padded month and day. For example, month 3 and day 7
                ' give the year followed by "03" and "07".
                idno = If(Now.Month > 9, Now.Year & Now.Month, Now.Year & "0" & Now.Month)
                idno &= If(Now.Day > 9, CStr(Now.Day), "0" & Now.Day)

                Dim RegKey2 As OpenNETCF.Win32.RegistryKey
                RegKey2 = OpenNETCF.Win32.Registry.CurrentUser.CreateSubKey("Software\DalderixFTP\subkey")
                ' On first run, the key is stored empty and today's date is stored, which starts
                ' the trial.
                RegKey2.SetValue("key", "")
                RegKey2.SetValue("date", idno)
                RegKey2.Close()
                TextBox15.Text = ""

            Else
                Dim RegFind1 As String = RegKey1.GetValue("key")
                Dim RegFind2 As String = RegKey1.GetValue("date")
                ' If the date is missing, the trial start is reset to today and the key is
                ' cleared, even when a key was stored.
                If RegFind2 Is Nothing Then
                    idno = If(Now.Month > 9, Now.Year & Now.Month, Now.Year & "0" & Now.Month)
                    idno &= If(Now.Day > 9, CStr(Now.Day), "0" & Now.Day)

                    Dim RegKey2 As OpenNETCF.Win32.RegistryKey
                    RegKey2 = OpenNETCF.Win32.Registry.CurrentUser.CreateSubKey("Software\DalderixFTP\subkey")
                    RegKey2.SetValue("key", "")
                    RegKey2.SetValue("date", idno)
                    RegKey2.Close()
                    TextBox15.Text = ""
                Else
                    TextBox15.Text = RegFind1
                    idno = RegFind2
                    RegKey1.Close()
                End If
            End If
            NoReg = 0
            ' An empty key means unregistered, which leads to the trial test below.
            If TextBox15.Text = "" Then
                NoReg = 1

            Else
                Dim loops, tottotot, tot, tot2 As Object
                Dim ss, idlen2, ss2, ss3 As String : Dim ii2, ii3 As String
                Dim iiii As Object
                iiii = 0
                ' Only a 10-character key is compared. A key of any other length is treated as
                ' unregistered.
                If TextBox15.Text.Length = 10 Then
                    tottotot = 0
                    ' Each device-code character's code plus 12 is split into its first and second
                    ' digits. For example, "A" gives 65 + 12 = 77, which adds "7" to ss and "7" to
                    ' ss2. "X" gives 100, so only "1" and "0" are kept.
                    For loops = 0 To 7
                        tot = Asc(TextBox5.Text.Substring(loops, 1)) + 12
                        ' ss and ss2 start as Nothing, and Visual Basic string concatenation
                        ' treats Nothing as an empty string.
                        ss += tot.ToString.Substring(0, 1)
                        ss2 += tot.ToString.Substring(1, 1)

                        tottotot += tot
                    Next
                    ii2 = ""
                    ii3 = ""
                    ' Each following stage splits the character codes of the previous stage's
                    ' digits in the same way. A digit from 0 to 9 plus 9 gives a code from 57 to
                    ' 66, so there are always two digits.
                    For loops = 0 To ss2.Length - 1
                        tot = Asc(ss2.Substring(loops, 1)) + 9
                        ii2 += tot.ToString.Substring(0, 1)
                        ii3 += tot.ToString.Substring(1, 1)
                    Next
                    Dim tt, ttot, ttot2 As String
                    tt = ""
                    ttot = ""
                    For loops = 0 To ii2.Length - 1
                        tot = Asc(ii2.Substring(loops, 1))
                        tt += tot.ToString.Substring(0, 1)
                        ttot += tot.ToString.Substring(1, 1)
                    Next
                    ttot2 = ""
                    ss3 = ""
                    For loops = 0 To ttot.Length - 1
                        tot = Asc(ttot.Substring(loops, 1))
                        ttot2 += tot.ToString.Substring(0, 1)
                        ss3 += tot.ToString.Substring(1, 1)
                    Next
                    ' Adds the character totals to the eight digit strings read as numbers. Each
                    ' string has eight digits, so the sum fits easily in a Long.
                    tottotot = tottotot + CLng(ss) + CLng(ss2) + CLng(ii2) + CLng(ii3) + CLng(tt) + CLng(ttot) + CLng(ttot2) + CLng(ss3)

                    idlen2 = tottotot.ToString
                    ' Keeps only the last eight digits of the sum.
                    If idlen2.Length > 8 Then
                        idlen2 = idlen2.Substring(idlen2.Length - 8)
                    End If
                    tot = 0
                    ' Sums the eight digits, giving a total from 0 to 72. A total below 10 gets a
                    ' leading "5", so 7 becomes "57", which keeps two check digits.
                    For loops = 0 To 7
                        tot += CInt(idlen2.Substring(loops, 1))

                    Next
                    If tot > 99 Then
                        ss2 = tot.ToString.Substring(tot.ToString.Length - 2)
                    ElseIf tot < 10 Then
                        ss2 = "5" + tot.ToString
                    Else
                        ss2 = tot.ToString
                    End If
                    ' The two check digits followed by the eight digits make ten digits, one for
                    ' each key character.
                    ss2 = ss2 + idlen2
                    For loops = 0 To ss2.Length - 1
                        SSSeq1(loops) = CInt(ss2.Substring(loops, 1))
                    Next
                    ' A fixed reordering of the ten digits gives the key expected for this device.
                    Dim ssttt(9) As String
                    ssttt(0) = SSSeq1(1).ToString
                    ssttt(1) = SSSeq1(6).ToString
                    ssttt(2) = SSSeq1(8).ToString
                    ssttt(3) = SSSeq1(4).ToString
                    ssttt(4) = SSSeq1(0).ToString
                    ssttt(5) = SSSeq1(2).ToString
                    ssttt(6) = SSSeq1(5).ToString
                    ssttt(7) = SSSeq1(7).ToString
                    ssttt(8) = SSSeq1(3).ToString
                    ssttt(9) = SSSeq1(9).ToString
                    idlen2 = ssttt(0) + ssttt(1) + ssttt(2) + ssttt(3) + ssttt(4) + ssttt(5) + ssttt(6) + ssttt(7) + ssttt(8) + ssttt(9)
                    tot = 0
                    ' Compares the keys character by character; a single difference marks the copy
                    ' as unregistered.
                    For loops = 0 To idlen2.Length - 1
                        If idlen2.Substring(loops, 1) <> TextBox15.Text.Substring(loops, 1) Then
                            tot += 1
                        End If
                    Next
                    If tot > 0 Then
                        NoReg = 1
                    End If
                Else
                    NoReg = 1
                End If
            End If
            ' OverSeqno receives the entered key whether or not it matched.
            OverSeqno = TextBox15.Text
            If NoReg = 1 Then
                Try
                    Dim TodayDate As Date
                    ' Parses the stored yyyymmdd date. A malformed value throws, and the Catch
                    ' below treats the trial as expired.
                    TodayDate = CDate(idno.Substring(0, 4) & "/" & idno.Substring(4, 2) & "/" & idno.Substring(6, 2))
                    ' The trial ends 15 days after the stored start date.
                    TodayDate = DateAdd(DateInterval.Day, 15, TodayDate)
                    If Now.Date > TodayDate Then
                        NoReg = 2
                    End If
                    If NoReg = 2 Then
                        ThisLine = Translate("expired", LanguageCode)
                        Me.Text = ThisLine
                    Else
                        ' Counts the days left. More than 20 or fewer than -1 counts as expired,
                        ' which catches a start date stored in the future. For example, a date 30
                        ' days ahead gives 45 days left, which exceeds 20, so the trial is
                        ' expired.
                        StrIDLength = CShort(DateDiff(DateInterval.Day, Now.Date, TodayDate))
                        If StrIDLength > 20 Or StrIDLength < -1 Then
                            NoReg = 2
                            ThisLine = Translate("expired", LanguageCode)
                            Me.Text = ThisLine
                        Else
                            ' The title shows the translated trial text followed by the days left,
                            ' for example "(12 Day)".
                            ThisLine = Translate("trial", LanguageCode) & "(" & StrIDLength & " Day)"
                            Me.Text = ThisLine
                        End If
                    End If
                Catch ex As Exception
                    NoReg = 2
                    ThisLine = Translate("expired", LanguageCode)
                    Me.Text = ThisLine
                End Try
            Else
                ThisLine = Translate("DalderixFTP", LanguageCode)
                Me.Text = ThisLine
            End If
            ' The S1 argument plays no part in the bitmap, which takes PictureBox1's current size.
            PictureBox1.Image = MakeBlankBitmap(S1)
            Panel1.Location = New Point(0, 0)
            Panel1.Visible = True
            ListView1.Visible = False
            Dim aaaa As System.Drawing.Size = TextBox1.Size
            Dim bbbb As System.Drawing.Size = Button1.Size
            ' The three buttons take the text boxes' height and keep their own width.
            bbbb.Height = aaaa.Height
            Button1.Size = bbbb
            Button2.Size = bbbb
            Button3.Size = bbbb
            WriteIniIP()
            HideWaitCursor()
        Catch ex As Exception
            ' Any failure in the registry or key steps leaves a trial state rather than an expired
            ' one.
            HideWaitCursor()
            ThisLine = Translate("trial", LanguageCode)
            Me.Text = ThisLine
            NoReg = 1
        End Try
    End Sub

    ''' <summary>
    ''' Each language item only sets the language code and reapplies it through ShowLanguage; none of
    ''' these handlers writes the language file.
    ''' </summary>
    Private Sub MenuItem55_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem55.Click
        LanguageCode = "(E)"
        ShowLanguage(LanguageCode)
    End Sub

    Private Sub MenuItem56_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem56.Click
        LanguageCode = "(F)"
        ShowLanguage(LanguageCode)
    End Sub

    Private Sub MenuItem57_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem57.Click
        LanguageCode = "(G)"
        ShowLanguage(LanguageCode)
    End Sub

    Private Sub MenuItem58_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem58.Click
        LanguageCode = "(I)"
        ShowLanguage(LanguageCode)
    End Sub

    Private Sub MenuItem59_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem59.Click
        LanguageCode = "(S)"
        ShowLanguage(LanguageCode)
    End Sub

    Private Sub MenuItem60_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem60.Click
        LanguageCode = "(P)"
        ShowLanguage(LanguageCode)
    End Sub

    Private Sub MenuItem61_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem61.Click
        LanguageCode = "(J)"
        ShowLanguage(LanguageCode)
    End Sub

    Private Sub MenuItem62_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem62.Click
        LanguageCode = "(T)"
        ShowLanguage(LanguageCode)
    End Sub

    Private Sub MenuItem63_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem63.Click
        LanguageCode = "(C)"
        ShowLanguage(LanguageCode)
    End Sub
    ''' <summary>
    ''' Clears the check marks on all nine language items. It is declared as a Function with no
    ''' return value, so it returns Nothing.
    ''' </summary>
    Function UncheckLanguages()
        MenuItem55.Checked = False
        MenuItem56.Checked = False
        MenuItem57.Checked = False
        MenuItem58.Checked = False
        MenuItem59.Checked = False
        MenuItem60.Checked = False
        MenuItem61.Checked = False
        MenuItem62.Checked = False
        MenuItem63.Checked = False
    End Function

    Private Const IOCTL_HAL_GET_DEVICEID As Integer = &H1010054

    ''' <summary>
    ''' Reads the DEVICE_ID record through KernelIoControl, retrying with the size it asks for, and
    ''' returns the preset ID's bytes in hex, "-", then the platform ID's bytes in hex.
    ''' </summary>
    Private Function GetDeviceID() As String
        ' The first five Int32 fields of the record are read below, which makes 20 bytes the
        ' minimum. The first field must hold the buffer size before the call.
        Dim OutBuff(19) As Byte
        Dim dwOutBytes As Integer
        BitConverter.GetBytes(OutBuff.Length).CopyTo(OutBuff, 0)
        Do Until KernelIoControl(IOCTL_HAL_GET_DEVICEID, IntPtr.Zero, 0, OutBuff, OutBuff.Length, dwOutBytes)
            ' Any error other than a too-small buffer throws, and Load's Catch then skips setting
            ' the device code.
            If System.Runtime.InteropServices.Marshal.GetLastWin32Error() <> ERROR_INSUFFICIENT_BUFFER Then
                Throw New System.ComponentModel.Win32Exception(ERROR_NOT_SUPPORTED)
            End If
            ' After a too-small call, the first field holds the size needed. ReDim without
            ' Preserve clears the buffer, so the size must be written into it again.
            ReDim OutBuff(BitConverter.ToInt32(OutBuff, 0) - 1)
            BitConverter.GetBytes(OutBuff.Length).CopyTo(OutBuff, 0)
        Loop
        ' The preset ID's offset and length are at bytes 4 and 8, and the platform ID's are at
        ' bytes 12 and 16. BitConverter.ToString gives text such as "AB-CD", and the dashes are
        ' removed on return.
        Dim PresetID As String = BitConverter.ToString(OutBuff, BitConverter.ToInt32(OutBuff, 4), BitConverter.ToInt32(OutBuff, 8))
        Dim PlatformID As String = BitConverter.ToString(OutBuff, BitConverter.ToInt32(OutBuff, 12), BitConverter.ToInt32(OutBuff, 16))
        Return PresetID.Replace("-", "") & "-" & PlatformID.Replace("-", "")
    End Function

    ''' <summary>
    ''' The picture under the main screen's boxes: a blank one of PictureBox1's size.
    ''' </summary>
    Private Function MakeBlankBitmap(ByVal S1 As String) As Bitmap
        Return New Bitmap(PictureBox1.Width, PictureBox1.Height)
    End Function
#End Region

End Class
