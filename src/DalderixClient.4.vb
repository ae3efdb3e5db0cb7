' Keeps a comma-delimited history of typed values in a text file and shows it in ListView1 in
' place of the input controls, so one entry can be copied back into a text box. It also browses
' local folders as a list of caret-delimited entries in AryFile, drawn six rows at a time into a
' bitmap, with per-entry selection flags in LocalMarks. ReadLocal or OpenLocalDir rebuild the list
' and reset the scroll and selection state, then call DrawLocalPane. Mouse clicks move the
' highlight, toggle marks and open folders. MenuItem11 checks that every marked file opens,
' uploads each one, then refreshes the second listing held in AryFile1.
Imports System
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Windows.Forms
Imports DalderixPhotoDll
Imports System.Math
Partial Public Class DalderixClient
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Strt1 is the history file and Strt2 the header label. The stored line has the form
    ''' ",red,blue,". Once the leading comma is dropped, each run of text ending in a comma becomes
    ''' one item, so "red,blue," lists "red" and "blue".
    ''' </summary>
    Public Function ShowSavedValues(ByVal Strt1 As String, ByVal Strt2 As String)
        Dim Filler As String
        Dim Filler101 As Font
        Dim Filler4, Filler2, Filler3 As Integer
        Dim FillerS As String
        ' A file under 5 bytes is deleted here, so the next check treats it as missing.
        If File.Exists(Strt1) = True Then
            Dim sr1 As StreamReader = New StreamReader(Strt1, System.Text.Encoding.UTF8)
            Filler3 = sr1.BaseStream.Length
            sr1.Close()
            If Filler3 < 5 Then
                File.Delete(Strt1)
            End If
        End If
        ' A missing or just deleted file gives an empty list.
        Filler = ","
        If File.Exists(Strt1) = True Then
            Dim sr As StreamReader = New StreamReader(Strt1, System.Text.Encoding.UTF8)
            ' Only the first line is used, because AddSavedValue keeps the whole history on one
            ' line.
            Filler = sr.ReadLine.ToString
            sr.Close()
        End If
        ' With the default "," this leaves an empty string, so no comma is found and the list
        ' stays empty.
        Filler = Filler.Substring(1)
        Me.ListView1.Columns().Clear()
        Filler101 = New Font("Arial", 12, FontStyle.Regular)
        Me.ListView1.Font = Filler101
        Me.ListView1.FullRowSelect = True
        FillerS = Translate(Strt2, LanguageCode)
        Me.ListView1.Columns.Add(New ColHeader(FillerS, 238, HorizontalAlignment.Left, True))
        FillerS = ","
        Me.ListView1.Items().Clear()
        ' Filler2 marks the start of the current value and Filler4 the comma ending it. An empty
        ' value between two adjacent commas is skipped. A final value is listed only when a comma
        ' follows it, and AddSavedValue's format always supplies one.
        Filler4 = Filler.IndexOf(FillerS)
        If Filler4 >= 0 Then
            Filler2 = 0
            Do
                Filler4 = Filler.IndexOf(FillerS, Filler2)
                If Filler4 >= 0 Then
                    If Filler4 > Filler2 Then
                        Dim Filler5(0) As String
                        Filler5(0) = Filler.Substring(Filler2, Filler4 - Filler2)
                        Dim MyItem5 As ListViewItem = New ListViewItem(Filler5)
                        Me.ListView1.Items.Add(MyItem5)
                    End If
                    Filler2 = Filler4 + 1
                End If
            Loop While Filler4 >= 0
        End If
        ' The list view uses MainMenu2, where Done leaves without copying and Return copies the
        ' chosen entry. MenuItem10 and MenuItem28 switch back to MainMenu1.
        Me.MenuItem10.Text = Translate("Done", LanguageCode)
        Me.MenuItem28.Text = Translate("Return", LanguageCode)
        Filler = Translate(Strt2, LanguageCode)
        Me.Menu = MainMenu2
        ' The header is the translated label with the item count appended directly after it.
        Me.ListView1.Columns.Item(0).Text = Filler & Me.ListView1.Items.Count
        ' The input controls are hidden while the list is shown. Both menu handlers below make
        ' them visible again.
        Me.Label1.Visible = False
        Me.Label2.Visible = False
        Me.Label3.Visible = False
        Me.Label4.Visible = False
        Me.Button1.Visible = False
        Me.Button2.Visible = False
        Me.Button3.Visible = False
        Me.TextBox1.Visible = False
        Me.TextBox2.Visible = False
        Me.TextBox3.Visible = False
        Me.TextBox4.Visible = False
        Me.PictureBox1.Visible = False
        Me.ListView1.Visible = True
        Me.ListView1.Focus()
    End Function
    ''' <summary>
    ''' Restores the input view without changing any text box. It only returns focus to the box that
    ''' opened the list.
    ''' </summary>
    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        Me.Menu = MainMenu1
        Me.Label1.Visible = True
        Me.Label2.Visible = True
        Me.Label3.Visible = True
        Me.Label4.Visible = True
        Me.Button1.Visible = True
        Me.Button2.Visible = True
        Me.Button3.Visible = True
        Me.TextBox1.Visible = True
        Me.TextBox2.Visible = True
        Me.TextBox3.Visible = True
        Me.TextBox4.Visible = True
        Me.PictureBox1.Visible = True
        Me.ListView1.Visible = False
        ' SavedValuesFor selects the text box that regains focus: 101 for TextBox1, 103 for TextBox3, 104
        ' for TextBox4.
        Select Case SavedValuesFor
            Case 101
                TextBox1.Focus()
            Case 103
                TextBox3.Focus()
            Case 104
                TextBox4.Focus()
        End Select
    End Sub
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ' LView1 keeps the last focused index even after the selection clears, so Return copies
        ' the item that was last chosen.
        If Me.ListView1.SelectedIndices.Count > 0 Then
            LView1 = Me.ListView1.FocusedItem.Index
        End If
    End Sub
    Private Sub MenuItem28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem28.Click
        ' These bounds checks reject an index left over from a longer earlier list, or one never
        ' set.
        If LView1 < 0 Then Exit Sub
        If LView1 >= Me.ListView1.Items.Count Then Exit Sub
        Me.Menu = MainMenu1
        Me.Label1.Visible = True
        Me.Label2.Visible = True
        Me.Label3.Visible = True
        Me.Label4.Visible = True
        Me.Button1.Visible = True
        Me.Button2.Visible = True
        Me.Button3.Visible = True
        Me.TextBox1.Visible = True
        Me.TextBox2.Visible = True
        Me.TextBox3.Visible = True
        Me.TextBox4.Visible = True
        Me.PictureBox1.Visible = True
        Me.ListView1.Visible = False
        ' The selected text goes to the same box that focus would return to in MenuItem10_Click.
        ' Any other SavedValuesFor value copies nothing.
        Select Case SavedValuesFor
            Case 101
                TextBox1.Text = Me.ListView1.Items(LView1).SubItems(0).Text
                TextBox1.Focus()
            Case 103
                TextBox3.Text = Me.ListView1.Items(LView1).SubItems(0).Text
                TextBox3.Focus()
            Case 104
                TextBox4.Text = Me.ListView1.Items(LView1).SubItems(0).Text
                TextBox4.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' Lists the root folder "\". Each entry is a type letter followed by caret fields: "d" for
    ''' folders with size 0, and "f" for files with their byte length. Names that contain "^" are
    ''' skipped because the caret separates fields.
    ''' </summary>
    Public Function ReadLocal()
        AryFile = New ArrayList()
        Dim MyDir As New DirectoryInfo("\")
        FillerDir = "\"
        Dim DirInfo As DirectoryInfo()
        DirInfo = MyDir.GetDirectories("*")
        Dim D1 As DirectoryInfo
        Dim Filler0 As String
        For Each D1 In DirInfo
            If D1.Name.ToString.IndexOf("^") < 0 Then
                Filler0 = "d" & D1.Name.ToString & "^" & D1.LastWriteTime & "^0^^"
                AryFile.Add(Filler0)
            End If
        Next
        Dim file1 As New DirectoryInfo("\")
        Dim Filez() As FileInfo
        Dim F1 As FileInfo
        Filez = file1.GetFiles("*.*")
        For Each F1 In Filez
            If F1.Name.ToString.IndexOf("^") < 0 Then
                Filler0 = "f" & F1.Name.ToString & "^" & F1.LastWriteTime & "^" & F1.Length.ToString & "^^"
                AryFile.Add(Filler0)
            End If
        Next
        ' The leading type letter makes the sort put the "a" parent entry first, then folders,
        ' then files.
        AryFile.Sort()
        ' The new mark array is all zeros, so nothing stays selected. Countd1 is the first visible
        ' row and UpButtom the highlighted row within the six on screen.
        ReDim LocalMarks(0 To AryFile.Count - 1)
        DataLong = 0
        UpButtom = 0
        Countd1 = 0
        DataSeqNo = 0
        Bmp1 = Nothing
        ' The 448 by 128 bitmap matches the WideNO and SubWideNO sizes set in DrawLocalPane.
        Bmp1 = New Bitmap(448, 128)
        LineNOa1 = 1
        DrawLocalPane()
        Tab2 = 21
    End Function
    ''' <summary>
    ''' Same as ReadLocal but for Rs1. Outside the root it adds an "a" parent entry whose fourth
    ''' caret field holds Rs1, such as "a..&lt;Dir&gt;^^^\Docs^" for "\Docs". The click and upload
    ''' handlers read that field to rebuild full paths.
    ''' </summary>
    Public Function OpenLocalDir(ByVal Rs1 As String)
        ShowWaitCursor()
        FillerDir = Rs1
        AryFile = New ArrayList()
        Dim MyDir As New DirectoryInfo(Rs1)
        Dim DirInfo As DirectoryInfo()
        Dim D1 As DirectoryInfo
        DirInfo = MyDir.GetDirectories("*")
        If Not Rs1 = "\" Then
            AryFile.Add("a..<Dir>^^^" & Rs1 & "^")
        End If
        Dim Filler0 As String
        For Each D1 In DirInfo
            If D1.Name.ToString.IndexOf("^") < 0 Then
                Filler0 = "d" & D1.Name.ToString & "^" & D1.LastWriteTime & "^0^^"
                AryFile.Add(Filler0)
            End If
        Next
        Dim file1 As New DirectoryInfo(Rs1)
        Dim Filez() As FileInfo
        Dim F1 As FileInfo
        Filez = file1.GetFiles("*.*")
        For Each F1 In Filez
            If F1.Name.ToString.IndexOf("^") < 0 Then
                ' File entries here carry "File" in the fourth field. ReadLocal leaves that field
                ' empty.
                Filler0 = "f" & F1.Name.ToString & "^" & F1.LastWriteTime & "^" & F1.Length.ToString & "^File^"
                AryFile.Add(Filler0)
            End If
        Next
        F1 = Nothing
        file1 = Nothing
        AryFile.Sort()
        ' The list changed, so the marks and scroll position are reset to the top before
        ' redrawing.
        ReDim LocalMarks(0 To AryFile.Count - 1)
        DataLong = 0
        UpButtom = 0
        Countd1 = 0
        DataSeqNo = 0
        LineNOa1 = 1
        Bmp1 = Nothing
        Bmp1 = New Bitmap(448, 128)
        DrawLocalPane()
        HideWaitCursor()
    End Function
    ''' <summary>
    ''' Fills DisPlayNo(0..5) with the rows from Countd1 onward. Each row is "B^" if highlighted or
    ''' "W^" if not, then the entry, then "S" for a marked file or "N" otherwise, then "^".
    ''' DisPlayNo(10) holds the position text. DataDraw1 then draws these into Bmp1 for PictureBox3.
    ''' </summary>
    Private Sub DrawLocalPane()
        Dim Filler, Filler3, Filler5, Filler6, Filler8, Filler9, FillerS As String
        Dim Filler4 As Integer
        Dim g As Graphics
        Dim Filler1, Filler2 As Integer
        Dim MyRand As New Random()
        Filler2 = 0
        Filler2 = 0
        ' Clears slots 0 to 6, so rows past the end of the list draw as empty.
        Do
            DisPlayNo(Filler2) = ""
            Filler2 = Filler2 + 1
        Loop While Filler2 <= 6
        Filler2 = 0
        OverSeqGameNo = 1
        QuantityNO = 1
        WideNO = 448
        SubWideNO = 128
        If AryFile.Count > 0 Then
            GotNo1 = 1
            ' The maximum is the last index, so the scroll value is the index of the top visible
            ' row.
            Me.VScrollBar1.Maximum = AryFile.Count - 1
            Me.VScrollBar1.Value = Countd1
            GotNo1 = 0
            Me.VScrollBar1.BringToFront()
            Filler8 = AryFile.Item(Countd1)
            Filler = Filler8
            ' A marked folder still shows "N", so only files appear as selected.
            If LocalMarks(Countd1) = 1 Then
                If Filler.Substring(0, 1) = "f" Then
                    Filler = Filler & "S"
                Else
                    Filler = Filler & "N"
                End If
            Else
                Filler = Filler & "N"
            End If
            If UpButtom = 0 Then
                DisPlayNo(Filler2) = "B^" & Filler & "^"
                ' FillerSeqNotext and EditFillerText record the highlighted entry for other
                ' handlers. The first is the type letter and name with its trailing caret.
                FillerSeqNotext = Trim(Filler8.Substring(0, Filler8.IndexOf("^") + 1))
                EditFillerText = Filler8
                ' The position counts from 1. Row 0 with Countd1 = 3 of 40 entries shows
                ' "...:4/40".
                DisPlayNo(10) = FillerS4 & ":" & (Countd1 + 1) & "/" & AryFile.Count
                Filler9 = Trim(Filler8.Substring(0, Filler8.IndexOf("^")))
            Else
                DisPlayNo(Filler2) = "W^" & Filler & "^"
            End If
        Else
            ' An empty folder still resets the scroll bar and shows the position as "0/0".
            GotNo1 = 1
            Me.VScrollBar1.Maximum = 0
            Me.VScrollBar1.Value = Countd1
            GotNo1 = 0
            Me.VScrollBar1.BringToFront()
            Filler8 = ""
            DisPlayNo(Filler2) = ""
            FillerSeqNotext = ""
            EditFillerText = Filler8
            DisPlayNo(10) = FillerS4 & ":0/" & AryFile.Count
        End If
        Filler2 = 1
        Do
            ' Rows 1 to 5 are filled only while Countd1 + row is inside the list.
            If Countd1 + Filler2 < AryFile.Count Then
                Filler = ""
                Filler5 = ""
                Filler3 = ""
                DisPlayNo(Filler2) = ""
                Filler8 = AryFile.Item(Countd1 + Filler2)
                Filler4 = Filler8.IndexOf("^")
                Filler9 = Trim(Filler8.Substring(0, Filler8.IndexOf("^")))
                Filler3 = Trim(Filler8.Substring(0, Filler8.IndexOf("^")))
                Filler = Filler8
                If LocalMarks(Countd1 + Filler2) = 1 Then
                    If Filler.Substring(0, 1) = "f" Then
                        Filler = Filler & "S"
                    Else
                        Filler = Filler & "N"
                    End If
                Else
                    Filler = Filler & "N"
                End If
                If Filler2 = UpButtom Then
                    DisPlayNo(Filler2) = "B^" & Filler & "^"
                    FillerSeqNotext = Trim(Filler8.Substring(0, Filler8.IndexOf("^") + 1))
                    EditFillerText = Filler8
                    ' With Countd1 = 3 and UpButtom = 2, the highlighted entry is index 5, shown
                    ' as "...:6/total".
                    DisPlayNo(10) = FillerS4 & ":" & (Countd1 + 1 + UpButtom) & "/" & AryFile.Count
                    Filler9 = Trim(Filler8.Substring(0, Filler8.IndexOf("^")))
                Else
                    DisPlayNo(Filler2) = "W^" & Filler & "^"
                End If
            End If
            Filler2 = Filler2 + 1
        Loop While Filler2 <= 5
        Upbot = 0
        Filler1 = 0
        Filler2 = 0
        DataDrawNo(Filler2) = New DataDraw1(Filler2)
        DataDrawNo(Filler2).setLocation(0)
        g = Graphics.FromImage(Bmp1)
        DataDrawNo(Filler2).draw(g)
        Me.PictureBox3.Image = Bmp1
        ' UpButtom1 keeps the row just drawn as highlighted. The next click passes it on as Hz1,
        ' the previous row.
        UpButtom1 = UpButtom
        g.Dispose()
    End Sub
    Private Sub PictureBox3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox3.MouseDown
        Dim Filler0 As Integer
        Dim Filler1 As Integer
        Dim Filler2 As Integer
        Dim Filler4 As String
        ' Maps the click to a row 19 pixels tall below a 20-pixel top band. For example, y = 60
        ' gives Int(40 × 1.06 / 19) = 2. The result is clamped to rows 0 to 5.
        Filler0 = e.Y - 20
        Filler1 = Int(Filler0 * 1.06 / 19)
        Filler2 = Int(e.X * 1.06 / 448)
        ' When LineNOC1 is 1, clicks on the pane are ignored.
        If LineNOC1 = 1 Then Exit Sub
        If Filler2 < 0 Then Exit Sub
        If Filler1 < 0 Then Filler1 = 0
        If Filler1 >= 6 Then Filler1 = 5
        If Filler1 >= AryFile.Count Then Exit Sub
        UpButtom = Filler1
        ' Every accepted click toggles the clicked entry's mark as well as moving the highlight. A
        ' folder's toggled mark is lost once its contents replace the list.
        If LocalMarks(Countd1 + UpButtom) = 0 Then
            LocalMarks(Countd1 + UpButtom) = 1
        Else
            LocalMarks(Countd1 + UpButtom) = 0
        End If
        Dim Filler9 As String
        ' The display string is read before the redraw. Its field 1 is the entry with its type
        ' letter, for example "dPics".
        Filler4 = DisPlayNo(Filler1)
        Dim FindA1 As New ArrayList()
        Dim Filler5 As String
        Dim Filler6 As String
        Dim Filler7 As Integer
        Filler7 = Encoding.UTF8.GetBytes(Filler4).Length
        Dim Filler8(Filler7) As Byte
        Filler8 = Encoding.UTF8.GetBytes(Filler4)
        FindA1 = SplitFields(Filler8, 2)
        Filler5 = FindA1.Item(1)
        ' For a folder, the new highlight is drawn and held for 200 ms so it shows before the list
        ' changes. The target path is the current path from the parent entry plus the name, for
        ' example "\Docs" and "dPics" giving "\Docs\Pics". At the root there is no parent entry,
        ' so it is "\" plus the name.
        If Filler5.Substring(0, 1) = "d"c Then
            Hz1 = UpButtom1
            Hz2 = UpButtom
            LineNOa1 = 2
            DrawLocalPane()
            Me.PictureBox3.Refresh()
            Thread.Sleep(200)
            Filler6 = AryFile.Item(0)
            Filler4 = Filler6.Substring(0, 1)
            FindA1 = New ArrayList()
            Filler7 = Encoding.UTF8.GetBytes(Filler6).Length
            ReDim Filler8(Filler7)
            Filler8 = Encoding.UTF8.GetBytes(Filler6)
            FindA1 = SplitFields(Filler8, 2)
            If Filler4 = "a" Then
                Filler6 = FindA1.Item(3) & "\" & Filler5.Substring(1)
            Else
                Filler6 = "\" & Filler5.Substring(1)
            End If
            Call OpenLocalDir(Filler6)
        Else
            ' For the parent entry, field 4 of the display string is the current path. The text
            ' after its last backslash is cut, so "\Docs\Pics" becomes "\Docs", while "\Docs" has
            ' its only backslash at 0 and goes to "\".
            If Filler5.Substring(0, 1) = "a"c Then
                Hz1 = UpButtom1
                Hz2 = UpButtom
                LineNOa1 = 2
                DrawLocalPane()
                Me.PictureBox3.Refresh()
                Thread.Sleep(200)
                Filler6 = FindA1.Item(4)
                Filler7 = Filler6.LastIndexOf("\")
                If Filler7 = 0 Then
                    Filler6 = "\"
                Else
                    Filler6 = Filler6.Substring(0, Filler7)
                End If
                Call OpenLocalDir(Filler6)
            Else
                ' Clicking a file only redraws, showing the moved highlight and the toggled mark.
                Hz1 = UpButtom1
                Hz2 = UpButtom
                LineNOa1 = 2
                DrawLocalPane()
            End If
        End If
    End Sub
    Private Sub VScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged
        ' GotNo1 is 1 while DrawLocalPane sets the scroll bar itself. This guard keeps that change
        ' from re-entering DrawLocalPane and resetting Countd1.
        If GotNo1 = 0 Then
            ' A scroll by the user changes only the top row. UpButtom is kept, so the highlight
            ' stays at the same screen position.
            Countd1 = Me.VScrollBar1.Value
            LineNOa1 = 1
            Call DrawLocalPane()
        End If
    End Sub
    ''' <summary>
    ''' Moves Strt2 to the front of the history in Strt1, creating the file as ",value," if needed.
    ''' Adding "a" to ",b,c," gives ",a,b,c,". A value containing a comma would later show as
    ''' several items.
    ''' </summary>
    Public Function AddSavedValue(ByVal Strt1 As String, ByVal Strt2 As String)
        Dim sw As StreamWriter
        Dim sr As StreamReader
        Dim Find1 As String
        Dim Filler2 As Integer
        Find1 = "," & Strt2 & ","
        If File.Exists(Strt1) = False Then
            sw = New StreamWriter(Strt1, False, System.Text.Encoding.UTF8)
            sw.WriteLine(Find1)
            sw.Close()
        Else
            sr = New StreamReader(Strt1, System.Text.Encoding.UTF8)
            ' Filler is the form-level field here, not a local variable.
            Filler = sr.ReadLine.ToString
            sr.Close()
            If Filler.IndexOf(Find1) < 0 Then
                Filler = "," & Strt2 & Filler
                ' Above 1000 characters, everything after the second-to-last comma is cut. This
                ' drops only the oldest value and keeps the trailing comma.
                If Filler.Length > 1000 Then
                    Filler2 = Filler.LastIndexOf(",", Filler.Length - 2)
                    Filler = Filler.Substring(0, Filler2 + 1)
                End If
                sw = New StreamWriter(Strt1, False, System.Text.Encoding.UTF8)
                sw.WriteLine(Filler)
                sw.Close()
            Else
                ' If the value is present but not first, for example "a" in ",b,a,", it is removed
                ' and prepended to give ",a,b,". At index 0 it is already first and the file is
                ' left alone.
                If Filler.IndexOf(Find1) > 0 Then
                    Filler = Filler.Replace(Find1, ",")
                    Filler = "," & Strt2 & Filler
                    sw = New StreamWriter(Strt1, False, System.Text.Encoding.UTF8)
                    sw.WriteLine(Filler)
                    sw.Close()
                End If
            End If
        End If
    End Function
    Private Sub MenuItem11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        ' When NoReg is 2, uploading is refused.
        If NoReg = 2 Then
            Filler = Translate("The program is expired", LanguageCode)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If
        ' If the list has grown past the mark array, it is treated as having nothing selected.
        If AryFile.Count > LocalMarks.Length Then
            Dim s1 As String
            Dim a2 As Short
            s1 = Translate("File not selected. Press Enter to select file.", LanguageCode)
            a2 = MsgBox(s1, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If
        Dim Filler8 As String
        Dim Filler9() As Byte
        Dim Filler13 As String
        Dim Filler6 As String
        Dim Filler11 As String
        Dim Filler1 As Integer
        Dim Filler2 As Integer
        Dim Filler3 As Integer
        Dim Filler5 As Integer
        Dim A1 As ArrayList
        Filler3 = 0
        ' The loop only needs one mark, so it stops at the first.
        For Filler2 = 0 To AryFile.Count - 1
            If LocalMarks(Filler2) = 1 Then
                Filler3 = Filler3 + 1
                Exit For
            End If
        Next
        If Filler3 = 0 Then
            Dim s1 As String
            Dim a2 As Short
            s1 = Translate("File not selected. Press Enter to select file.", LanguageCode)
            a2 = MsgBox(s1, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If
        Dim Filler7 As String
        Dim Filler10 As Short
        Filler7 = Translate("Do you want to Upload?", LanguageCode)
        Filler10 = MsgBox(Filler7, MsgBoxStyle.YesNo, MessageTitle)
        If Filler10 = MsgBoxResult.No Then Exit Sub
        Dim Filler12 As String
        ' Filler12 is the second listing's current path, taken from its parent entry, or the root.
        ' It is used to reload that listing after the upload.
        If AryFile1.Count > 0 Then
            Filler11 = AryFile1.Item(0)
            Filler7 = Filler11.Substring(0, 1)
            A1 = New ArrayList()
            Filler3 = Encoding.UTF8.GetBytes(Filler11).Length
            ReDim Filler9(Filler3)
            Filler9 = Encoding.UTF8.GetBytes(Filler11)
            A1 = SplitFields(Filler9, 2)
            If Filler7 = "a" Then
                Filler12 = A1.Item(3)
            Else
                Filler12 = "\"
            End If
        Else
            Filler12 = "\"
        End If
        ' Filler8 is the local folder path, found the same way from AryFile.
        Filler11 = AryFile.Item(0)
        Filler7 = Filler11.Substring(0, 1)
        A1 = New ArrayList()
        Filler3 = Encoding.UTF8.GetBytes(Filler11).Length
        ReDim Filler9(Filler3)
        Filler9 = Encoding.UTF8.GetBytes(Filler11)
        A1 = SplitFields(Filler9, 2)
        If Filler7 = "a" Then
            Filler8 = A1.Item(3)
        Else
            Filler8 = "\"
        End If
        Filler1 = 0
        Filler6 = Me.Text
        ShowWaitCursor()
        ' The first pass opens and reads each marked file, so an unreadable file stops the upload
        ' before anything is sent. It also counts the files into Filler1 for the progress text.
        ' Marked folders and the parent entry are skipped.
        Try
            For Filler2 = 0 To AryFile.Count - 1
                If LocalMarks(Filler2) = 1 Then
                    Filler11 = AryFile.Item(Filler2)
                    Filler7 = Filler11.Substring(0, 1)
                    A1 = New ArrayList()
                    Filler3 = Encoding.UTF8.GetBytes(Filler11).Length
                    ReDim Filler9(Filler3)
                    Filler9 = Encoding.UTF8.GetBytes(Filler11)
                    A1 = SplitFields(Filler9, 2)
                    If Filler7 = "f" Then
                        Filler11 = A1.Item(0)
                        Filler11 = Filler11.Substring(1)
                        ' At the root the path already ends in "\", so no second separator is
                        ' added.
                        If Filler8 = "\" Then
                            Filler13 = Filler8 & Filler11
                        Else
                            Filler13 = Filler8 & "\" & Filler11
                        End If
                        Dim sr1 As StreamReader = New StreamReader(Filler13, System.Text.Encoding.UTF8)
                        Filler = sr1.ReadLine()
                        sr1.Close()
                        Filler1 = Filler1 + 1
                    End If
                End If
            Next
        Catch ex As Exception
            HideWaitCursor()
            Filler = Translate("The selected file cannot be opened", LanguageCode)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Me.Text = Filler6
            Exit Sub
        End Try
        Try
            Filler5 = 1
            For Filler2 = 0 To AryFile.Count - 1
                If LocalMarks(Filler2) = 1 Then
                    Filler11 = AryFile.Item(Filler2)
                    Filler7 = Filler11.Substring(0, 1)
                    A1 = New ArrayList()
                    Filler3 = Encoding.UTF8.GetBytes(Filler11).Length
                    ReDim Filler9(Filler3)
                    Filler9 = Encoding.UTF8.GetBytes(Filler11)
                    A1 = SplitFields(Filler9, 2)
                    If Filler7 = "f" Then
                        Me.Text = "Sending.." & Filler5 & "/" & Filler1
                        Filler11 = A1.Item(0)
                        Filler11 = Filler11.Substring(1)
                        If Filler8 = "\" Then
                            Filler13 = Filler8 & Filler11
                        Else
                            Filler13 = Filler8 & "\" & Filler11
                        End If
                        ' UploadFile signals a refusal by setting RunEr to 1. It is cleared before
                        ' each call, and a refusal stops the remaining files.
                        RunEr = 0
                        Call UploadFile(Filler13, False)
                        If RunEr = 1 Then
                            HideWaitCursor()
                            Filler = Translate("Access is denied", LanguageCode)
                            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
                            Me.Text = Filler6
                            Exit Sub
                        End If
                        ' There is a one-second pause after each file. Filler5 numbers the files
                        ' for the title, as in "Sending..2/5".
                        Thread.Sleep(1000)
                        Filler5 = Filler5 + 1
                    End If
                End If
            Next
            OpenRemoteDir(Filler12, "")
            AryFile1.Sort()
            ' The second listing is re-sorted and its selections cleared, in the same way OpenLocalDir
            ' handles the first.
            ReDim RemoteMarks(0 To AryFile1.Count - 1)
            ' DataLong and DataSeqNo are shared with the local pane and are reset here too.
            DataLong = 0
            UpButtomA = 0
            CountdA1 = 0
            DataSeqNo = 0
            Bmp2 = Nothing
            Bmp2 = New Bitmap(448, 128)
            LineNOa1 = 1
            DrawRemotePane()
            HideWaitCursor()
            Filler = Translate("Transfer successful", LanguageCode)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Me.Text = Filler6
        Catch ex As Exception
            HideWaitCursor()
            Filler = Translate("Network connect fail", LanguageCode)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Me.Text = Filler6
        End Try
    End Sub
    ''' <summary>
    ''' Marks every entry, including folders and the parent entry. Only marked files display as
    ''' selected or are uploaded.
    ''' </summary>
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ReDim LocalMarks(0 To AryFile.Count - 1)
        Dim Filler1 As Integer
        For Filler1 = 0 To AryFile.Count - 1
            LocalMarks(Filler1) = 1
        Next
        LineNOa1 = 1
        DrawLocalPane()
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        ' A fresh array clears every mark. The scroll position and highlight are kept.
        ReDim LocalMarks(0 To AryFile.Count - 1)
        LineNOa1 = 1
        DrawLocalPane()
    End Sub
End Class
