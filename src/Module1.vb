''' <summary>
''' Holds the application's global state and shared helpers. The public fields carry folder paths,
''' list contents and repaint flags read by drawing code, such as DisPlayNo1, LineNOa1, Hz1, Hz2,
''' WideNO and Bmp2, which DataDraw2 uses. Translate looks up localized text and also fills in and
''' creates the folder paths, so a call with a non-Nothing Language must come before anything that
''' relies on OpenDataDirData. FillerReadSeqNo uses FindSequence to read a number from the end of a
''' file and return it incremented.
''' </summary>
Module Module1
    Public LanguageCode As String
    Public OpenDataDir As String
    Public OpenDataDirTemp As String
    Public OpenDataDirData As String
    Public LimitUser As String

    Public OpenDataDirIOFile As String
    Public OpenDataDirWav As String
    Public OpenDataDirPhrase As String
    Public OpenDataDirServer As String
    Public OpenDataDirTracking As String
    Public OpenSurveyDataDir As String
    Public OpenDataWrite As String

    Public MessageTitle As String
    Public Hz1 As Integer
    ''' <summary>
    ''' DataDraw2 clears the Hz1 row's highlight when it differs from Hz2 and may highlight the Hz2
    ''' row.
    ''' </summary>
    Public Hz2 As Integer

    Public Const EM_SETINPUTMODE As Int32 = 222
    Public Const EIM_SPELL As Int32 = 0
    Public Const EIM_AMBIG As Int32 = 1
    Public Const EIM_NUMBERS As Int32 = 2
    Public Bmp3 As Bitmap
    ''' <summary>
    ''' Drawing surface that DataDraw2 paints rows onto and then blits; it must be created before a
    ''' DataDraw2 is constructed.
    ''' </summary>
    Public Bmp2 As Bitmap

    Public Bmp1 As Bitmap

    Public RunIn As Int16 = 0

    Public SendBluetoothAddress As String = ""
    Public IpAdd As String = ""


    Public AryFile As ArrayList

    Public AryFile1 As ArrayList

    Public Run3 As Int16
    Public Run4 As Int16
    Public NoReg As Int16

    Public DelayNo As Integer = 180


    Public ColS1 As String
    Public RowS1 As String

    Public OverSeqGameNo As Int16 = 24
    Public QuantityNO As Int16 = 25
    ''' <summary>
    ''' Width in pixels that DataDraw2 uses for row fills and separator lines; SubWideNO is the
    ''' height of its full background fill.
    ''' </summary>
    Public WideNO As Int16 = 35
    Public SubWideNO As Int16 = 33
    Public RunEr As Int16 = 0
    Public StartSeqNo As Integer = 0
    Public Eclo1 As Int16 = 0
    Public OverSeqno As String = ""
    Public LineNO As Integer = 0
    Public LineNOB1 As Int16 = 0
    ''' <summary>
    ''' 1 makes DataDraw2 repaint every row; 2 makes it repaint only the rows numbered Hz1 and Hz2.
    ''' </summary>
    Public LineNOa1 As Int16 = 0
    Public LineNOC1 As Int16 = 0
    Public DisPlayNo(10) As String
    ''' <summary>
    ''' DataDraw2 reads "^"-separated row records from here and draws index 10 as its header text;
    ''' an empty entry leaves its row blank.
    ''' </summary>
    Public DisPlayNo1(10) As String

    ''' <summary>
    ''' Looks up "#key~" (with the key lowercased) in Data\DalderixFTPTranslate.txt. It returns the
    ''' text between the last "~" before Language and Language on that line. For example,
    ''' "#save~Enregistrer^" with Language "^" gives "Enregistrer". Key is returned unchanged when
    ''' Language is Nothing or nothing matches. It also sets and creates the data folders, and shows a
    ''' message and returns Nothing on an exception.
    ''' </summary>
    Public Function Translate(ByVal Key As String, ByVal Language As String) As String
        Dim Shif As String
        Dim j, Sno, Ono As Integer
        Dim Sk1 As String = "                          "
        Dim List() As Byte
        Dim Dot() As Byte = New Byte(1) {}
        Dim crt1() As Byte
        Dim DotL() As Byte
        Dim DotLA1() As Byte
        Dim Ss1 As String
        Dim Ss2 As String
        Dim S2 As Integer
        Dim S2A, S2B As Integer
        Dim SeqNoString As String
        Try
            If Language Is Nothing Then
                Translate = Key
                Return Translate
            End If

            Dot = System.Text.Encoding.UTF8.GetBytes(vbCr)

            DotL = New Byte(1) {}
            DotL = System.Text.Encoding.UTF8.GetBytes(vbLf)

            crt1 = New Byte(1) {}
            DotLA1 = New Byte(1) {}
            DotLA1 = System.Text.Encoding.UTF8.GetBytes("#")


            ' CodeBase yields the assembly's path, and everything up to and including the last
            ' backslash is kept. With no backslash, Substring(0, 0) is empty and ".\" is used.
            Ss1 = System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase
            OpenDataDir = Ss1.Substring(0, Ss1.LastIndexOf("\") + 1)
            If OpenDataDir = "" Then OpenDataDir = ".\"

            OpenDataDirTemp = OpenDataDir & "Temp"
            If Not System.IO.Directory.Exists(OpenDataDirTemp) Then
                System.IO.Directory.CreateDirectory(OpenDataDirTemp)
            End If

            OpenDataDirTracking = OpenDataDir & "Tracking"
            If Not System.IO.Directory.Exists(OpenDataDirTracking) Then
                System.IO.Directory.CreateDirectory(OpenDataDirTracking)
            End If

            OpenDataDirServer = OpenDataDir & "Server"
            If Not System.IO.Directory.Exists(OpenDataDirServer) Then
                System.IO.Directory.CreateDirectory(OpenDataDirServer)
            End If

            OpenDataDirData = OpenDataDir & "Data"
            If Not System.IO.Directory.Exists(OpenDataDirData) Then
                System.IO.Directory.CreateDirectory(OpenDataDirData)
            End If

            ' Only the key is lowercased; the file is matched byte for byte, so its keys must
            ' already be lowercase.
            SeqNoString = Key.ToLower
            Ss2 = "#" & SeqNoString & "~"

            Dim file4 As String = OpenDataDirData & "\DalderixFTPTranslate.txt"

            S2 = System.Text.Encoding.UTF8.GetBytes(Ss2).Length

            Dim temp2Bytes2(S2) As Byte
            temp2Bytes2 = System.Text.Encoding.UTF8.GetBytes(Ss2)

            ' The buffer holds 100002 bytes, but each read fills at most the first 100000.
            ReDim List(100001)

            Dim j1, ztx As Integer
            Dim S3 As System.IO.StreamReader
            Dim FileSize, Rtr3, ItemCount, LineO As Integer

            j = 0
            FileSize = 0
            S3 = New System.IO.StreamReader(file4, System.Text.Encoding.UTF8)
            FileSize = S3.BaseStream.Length
            S3.Close()

            S3 = New System.IO.StreamReader(file4, System.Text.Encoding.UTF8)

            ' Searching starts at byte 3, so the file's first three bytes are never matched.
            Rtr3 = 3
            LineO = 0
            ' Each new chunk starts keylen - 1 bytes before the previous one ended, so a key split
            ' across a boundary is still found. For "#save~" (6 bytes), the step is 99995 and the
            ' overlap is 5.
            S2 = 100000 - temp2Bytes2.Length + 1

i1:             S3.BaseStream.Seek(Rtr3, IO.SeekOrigin.Begin)

            S3.BaseStream.Read(List, 0, 100000)
            ItemCount = 0

            ' Jumps to the first byte equal to the key's first byte; if there is none, j1 ends at
            ' 100001 and the Do loop does not run.
            For j1 = 0 To 100000
                If List(j1) = temp2Bytes2(0) Then
                    Exit For
                End If
            Next
            ItemCount = j1

            Do While ItemCount <= 100000
                S2A = 0
                For S2B = 0 To temp2Bytes2.Length - 1
                    If temp2Bytes2(S2B) <> List(ItemCount + S2B) Then
                        Exit For
                    Else
                        S2A = S2A + 1
                    End If
                Next
                ' A full match is used only when its file offset lies before FileSize.
                If S2A = temp2Bytes2.Length Then

                    If (Rtr3 + ItemCount) < FileSize Then
                        LineO = (Rtr3 + ItemCount) - 1
                        S3.Close()
                        S3 = New System.IO.StreamReader(file4, System.Text.Encoding.UTF8)

                        ' Walks back byte by byte to the previous line feed; if none exists down
                        ' to byte 3, the loop ends with ztx = 2, so reading starts at byte 3.
                        For ztx = LineO To 3 Step -1
                            S3.BaseStream.Seek(ztx, IO.SeekOrigin.Begin)
                            crt1(0) = S3.BaseStream.ReadByte()

                            If crt1(0) = DotL(0) Then
                                Exit For
                            End If
                        Next

                        S3.Close()
                        S3 = New System.IO.StreamReader(file4, System.Text.Encoding.UTF8)
                        ' ztx + 1 is the first byte of the line containing the key, and ReadLine
                        ' then returns that whole line.
                        S3.BaseStream.Position = ztx + 1

                        Shif = S3.ReadLine().ToString()
                        Sno = Shif.IndexOf(Language)

                        ' Language at position 0 of the line is treated as no match.
                        If Sno > 0 Then
                            Ono = Shif.LastIndexOf("~", Sno)
                            If Ono > 0 Then

                                SeqNoString = Shif.Substring(Ono + 1, (Sno - Ono) - 1)
                                S3.Close()
                                Translate = SeqNoString
                                Return Translate
                            Else
                                S3.Close()
                                Translate = Key
                                Return Translate
                            End If
                        Else
                            S3.Close()
                            Translate = Key
                            Return Translate
                        End If
                    End If
                Else
                    ' On a partial match, resumes the first-byte scan just after the failed
                    ' position.
                    For j1 = (ItemCount + 1) To 100000
                        If List(j1) = temp2Bytes2(0) Then
                            Exit For
                        End If
                    Next
                    ItemCount = j1
                End If
            Loop

            ' With no usable match in this chunk, advances by the overlapping step and searches
            ' again while the start is still inside the file.
            Rtr3 = Rtr3 + S2
            If Rtr3 < FileSize Then
                GoTo i1
            End If
            S3.Close()

            List = Nothing
            Translate = Key
            Return Translate
        Catch ex As Exception
            MsgBox(ex.ToString(), , MessageTitle)
        End Try


    End Function


    ''' <summary>
    ''' Returns, as text, one more than the number found on the line that starts at the last byte
    ''' equal to Seq's first byte. Returns "1" when the file is missing, is 10 bytes or shorter, or
    ''' has no such byte. Sno and Ono give the start and length of the number, so a line "#00042x"
    ''' with Sno 1 and Ono 5 gives "43".
    ''' </summary>
    Public Function FillerReadSeqNo(ByVal FileS As String, ByVal Seq As String, ByVal Sno As Int16, ByVal Ono As Int16) As String
        Dim j As Integer
        Dim Ifile As String
        Dim pp As Integer
        Dim List() As Byte
        Dim Fn3, Mp1 As String
        Dim key As String = "0000000000"
        Dim s1 As System.IO.StreamReader
        Dim Fl2, Fl7 As Integer


        ReDim List(100000)

        Ifile = FileS
        If System.IO.File.Exists(Ifile) Then

            s1 = New System.IO.StreamReader(Ifile, System.Text.Encoding.UTF8)
            Fl2 = s1.BaseStream.Length
            s1.Close()
            ' Only the last 100000 bytes are searched: Fl2 becomes the file offset of that window,
            ' or 0 for shorter files.
            If Fl2 > 10 Then
                If Fl2 > 100000 Then
                    Fl2 = Fl2 - 100000
                Else
                    Fl2 = 0
                End If


                j = System.Text.Encoding.UTF8.GetBytes(Seq).Length
                Dim temp2Bytes(j) As Byte
                temp2Bytes = System.Text.Encoding.UTF8.GetBytes(Seq)
                s1 = New System.IO.StreamReader(Ifile, System.Text.Encoding.UTF8)
                s1.BaseStream.Seek(Fl2, IO.SeekOrigin.Begin)
                s1.BaseStream.Read(List, 0, 100000)

                Fl7 = FindSequence(List, temp2Bytes)
                s1.Close()
                If Fl7 >= 0 Then

                    s1 = New System.IO.StreamReader(Ifile, System.Text.Encoding.UTF8)

                    ' Fl2 + Fl7 turns the buffer index back into a file offset, so ReadLine starts
                    ' at the matched byte, not at the start of its line.
                    s1.BaseStream.Position = Fl2 + Fl7
                    Fn3 = s1.ReadLine().ToString()
                    s1.Close()

                    Mp1 = Fn3.Substring(Sno, Ono)

                    ' CInt throws on non-numeric text, and any leading zeros are dropped from the
                    ' result.
                    pp = CInt(Mp1) + 1
                    Mp1 = pp.ToString
                    Return Mp1
                Else
                    Mp1 = "1"
                    Return Mp1
                End If
            Else

                Mp1 = "1"
                Return Mp1
            End If


        Else

            Mp1 = "1"


            Return Mp1
        End If

    End Function

    ''' <summary>
    ''' Scans from the end and returns the index of the last byte equal to value(0), or -1 if there
    ''' is none; the later bytes of value are not compared.
    ''' </summary>
    Public Function FindSequence(ByVal list() As Byte, ByVal value() As Byte) As Integer

        Dim i As Integer

        Dim temp2() As Byte

        Dim len1 As Integer
        len1 = value.Length

        ReDim temp2(len1)
        Dim temp2len As Integer
        temp2len = 0
        For i = list.Length - 1 To 0 Step -1
            If list(i) = value(0) Then
                FindSequence = i
                Exit Function
            End If
        Next
        FindSequence = -1
        Return -1

    End Function

    ''' <summary>
    ''' Pair with HideWaitCursor, which restores the default cursor.
    ''' </summary>
    Public Sub ShowWaitCursor()
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        System.Windows.Forms.Cursor.Show()
    End Sub


    Public Sub HideWaitCursor()
        System.Windows.Forms.Cursor.Current = Cursors.Default
        System.Windows.Forms.Cursor.Hide()
    End Sub


End Module
