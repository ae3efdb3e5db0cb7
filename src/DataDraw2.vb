' Paints a six-row list view into the shared bitmap Bmp2, which draw later copies onto a caller's
' Graphics. The constructor reads rows thisnumber through thisnumber + 5 from DisPlayNo1, each one
' a "^"-separated record. For each row it draws a separator, an optional highlight, a marker, an
' icon and text, and it then draws a header band holding DisPlayNo1(10). Module state picks the
' mode: LineNOa1 = 1 repaints everything, and LineNOa1 = 2 repaints only the rows numbered Hz1 and
' Hz2. Bmp2 must exist before construction, and OpenDataDirData must point at the folder holding
' the icon images.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms

Public Class DataDraw2
    Const SHGFI_ICON = &H100
    Const SHGFI_SMALLICON = &H1 'Small Icon
    Const SHGFI_LARGEICON = &H0  'Large Icon

    Dim nIndex = 0
    Public Position As Integer = 0
    ''' <summary>
    ''' Holds the first row index passed to the constructor, and is set only once painting has
    ''' finished.
    ''' </summary>
    Public number As Integer
    ''' <summary>
    ''' Replaced by a 12-point Arial font in the constructor and disposed at its end, so this font
    ''' cannot be used for drawing after construction.
    ''' </summary>
    Dim f As New Font("Impact", 14, FontStyle.Regular)
    ''' <summary>
    ''' Never assigned in this class, so draw places the image at (0, 0).
    ''' </summary>
    Dim chords As New Point
    Public Sub setLocation(ByVal thisPosition As Integer)
        Position = thisPosition
    End Sub

    ''' <summary>
    ''' Sequential layout with Ansi strings makes the fields marshal in declared order, with the two
    ''' names as fixed inline character buffers of 260 and 80.
    ''' </summary>
    <Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> _
Public Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As Integer
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=260)> _
        Public szDisplayName As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=80)> _
        Public szTypeName As String
    End Structure

    Public Declare Function SHGetFileInfo Lib "coredll" (ByVal pszPath As String, _
ByVal dwFileAttributes As Integer, _
ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, _
ByVal uFlags As Integer) As IntPtr

    ''' <summary>
    ''' thisnumber is the DisPlayNo1 index of the top row; thisnumber + 5 must not exceed 10, the
    ''' last index of DisPlayNo1, or the row lookup throws.
    ''' </summary>
    Public Sub New(ByVal thisnumber As Integer)
        Dim Smgr As System.Drawing.Graphics
        Smgr =  _
         System.Drawing.Graphics.FromImage(Bmp2)

        Dim fm As New Font("Arial", 9, FontStyle.Regular)
        f = New Font("Arial", 12, FontStyle.Regular)
        Dim Fcd As New Font("Arial", 14, FontStyle.Regular)
        Dim TsC As New SolidBrush(Color.Blue)
        Dim Sdr As New Pen(Color.Black)
        Dim Bdr As New Pen(Color.LightPink)

        Dim img2 As String
        Dim i As Integer
        Dim ii As Integer


        Dim imgfile As Object = New System.Drawing.Bitmap(16, 16)

        Dim Zifi As SHFILEINFO
        ' Filled to exactly the SizeConst lengths, so the fixed-length buffers marshal at their
        ' full declared size.
        Zifi.szDisplayName = New String(Chr(&H0), 260)
        Zifi.szTypeName = New String(Chr(&H0), 80)


        Dim Sj1() As String = New String(55) {}
        Dim Sj1D(20) As String
        Dim Nco(20) As Int16
        ' A full repaint first clears the whole WideNO by SubWideNO area; a partial repaint keeps
        ' what is already on Bmp2 and overwrites only the chosen rows.
        If LineNOa1 = 1 Then
            Smgr.FillRectangle(New SolidBrush(Color.LemonChiffon), 0, 0, WideNO, SubWideNO)
        End If
        Dim s2 As Int16
        Dim sd1, Rsn, Ruf, sqs1 As Integer
        Dim Rso As String
        s2 = 0
        Dim Sqs As Integer
        Dim s2b As String
        Dim s2a As String
        Dim Ss2 As Int16
        Dim brush1 As SolidBrush
        brush1 = New SolidBrush(Color.Black)
        ' Each row is 18 pixels tall below a 20-pixel header: row s2 has its separator at y = 18 *
        ' s2 + 20 and its content from y = 18 * s2 + 21, so row 2 starts its content at 57.
        Dim LineSep As Int16 = 18

        s2 = 0


        Sqs = 0
        ' s2 advances for every index, whether drawn or skipped, so a row keeps its vertical slot
        ' during a partial repaint.
        For Ss2 = thisnumber To (thisnumber + 5)
            If LineNOa1 = 1 Or ((LineNOa1 = 2) And ((Ss2 = Hz1) Or (Ss2 = Hz2))) Then
                ' When the two marked rows differ, the Hz1 row is refilled with the background
                ' colour to clear any green highlight it carries, while the Hz2 row may get that
                ' highlight below.
                If (LineNOa1 = 2) And (Ss2 = Hz1) And (Hz1 <> Hz2) Then
                    brush1 = New SolidBrush(Color.LemonChiffon)
                    Smgr.FillRectangle(brush1, 0, LineSep * s2 + 21, WideNO, LineSep - 1)

                End If
                Smgr.DrawLine(Sdr, 0, (LineSep * s2) + 20, WideNO, (LineSep * s2) + 20)

                If Not DisPlayNo1(Ss2) = "" Then


                    Sqs = Sqs + 1
                    Rso = DisPlayNo1(Ss2)
                    ' Fields that this row does not give stay empty, not the last row's.
                    For sd1 = 0 To 55
                        Sj1(sd1) = ""
                    Next
                    Ruf = 0
                    Rsn = 0
                    sd1 = 0
                    ' Splits the record on "^" into Sj1, storing at most 50 fields, and drops any
                    ' text after the last "^". For example, "B^fa.txt^x^1500^" gives Sj1(0) = "B",
                    ' Sj1(1) = "fa.txt", Sj1(2) = "x" and Sj1(3) = "1500".
                    Do
                        Rsn = Rso.IndexOf("^", Ruf)
                        If Rsn >= 0 Then
                            If Rsn = Ruf Then
                                Sj1(sd1) = ""
                            Else
                                Sj1(sd1) = Rso.Substring(Ruf, Rsn - Ruf)
                            End If
                            sd1 = sd1 + 1
                            Ruf = Rsn + 1
                        End If
                    Loop Until (Rsn < 0) Or (sd1 > 49)
                    TsC = New SolidBrush(Color.DarkBlue)
                    Dim sz1, sz2 As SizeF

                    sz1 = Smgr.MeasureString(s2a, f)
                    sz2 = Smgr.MeasureString(s2b, f)
                    ' Field 0 equal to "B" paints the row light green; in a partial repaint this
                    ' happens only on the Hz2 row.
                    If Sj1(0) = "B" Then
                        If (LineNOa1 = 1) Or ((LineNOa1 = 2) And (Ss2 = Hz2)) Then

                            brush1 = New SolidBrush(Color.LightGreen)
                            Smgr.FillRectangle(brush1, 0, LineSep * s2 + 21, WideNO, LineSep - 1)
                        End If
                    End If
                    ' Field 5 equal to "S" draws a right-pointing triangle from vertical lines at
                    ' x = 19 to 26, each two pixels shorter than the last, from 16 pixels tall
                    ' down to 2. The loop stops when sqs1 reaches 9, because 2 * 9 + 1 = 19 >= 18.
                    If Sj1(5) = "S" Then
                        sd1 = 19
                        sqs1 = 1
                        Do
                            Smgr.DrawLine(Bdr, sd1, (LineSep * s2) + 20 + sqs1, sd1, (LineSep * s2) + 20 + (LineSep - sqs1))
                            sd1 = sd1 + 1
                            sqs1 = sqs1 + 1
                        Loop Until (sqs1 * 2) + 1 >= LineSep
                    End If


                    ' Field 1 must hold at least one character: its first character is the row
                    ' kind ("f", "a" or other), and the trimmed rest is the displayed name.
                    s2a = Sj1(1)
                    s2b = s2a.Substring(0, 1)

                    s2a = Trim(s2a.Substring(1))


                    Rso = s2a

                    '------------------------------------------------------------------------------------------

                    If s2b = "f" Then
                        ' IndexOf(...) > 0 means the extension appears anywhere after the first
                        ' character, so "a.zip.txt" gets the zip icon, while a name that starts
                        ' with ".jpg" falls through to the text icon.
                        If s2a.ToLower.IndexOf(".jpg") > 0 Then
                            img2 = OpenDataDirData & "\picturebmp.jpg"
                        ElseIf s2a.ToLower.IndexOf(".png") > 0 Then
                            img2 = OpenDataDirData & "\picturebmp.jpg"
                        ElseIf s2a.ToLower.IndexOf(".bmp") > 0 Then
                            img2 = OpenDataDirData & "\picturebmp.jpg"
                        ElseIf s2a.ToLower.IndexOf(".gif") > 0 Then
                            img2 = OpenDataDirData & "\picturebmp.jpg"
                        ElseIf s2a.ToLower.IndexOf(".2bp") > 0 Then
                            img2 = OpenDataDirData & "\picturebmp.jpg"
                        ElseIf s2a.ToLower.IndexOf(".png") > 0 Then
                            img2 = OpenDataDirData & "\picturebmp.jpg"
                        ElseIf s2a.ToLower.IndexOf(".ico") > 0 Then
                            img2 = OpenDataDirData & "\picturebmp.jpg"
                        ElseIf s2a.ToLower.IndexOf(".exe") > 0 Then
                            img2 = OpenDataDirData & "\extbmp.jpg"
                        ElseIf s2a.ToLower.IndexOf(".dll") > 0 Then
                            img2 = OpenDataDirData & "\dllbmp.jpg"
                        ElseIf s2a.ToLower.IndexOf(".zip") > 0 Then
                            img2 = OpenDataDirData & "\zipbmp.jpg"
                        ElseIf s2a.ToLower.IndexOf(".cab") > 0 Then
                            img2 = OpenDataDirData & "\zipbmp.jpg"
                        ElseIf s2a.ToLower.IndexOf(".rar") > 0 Then
                            img2 = OpenDataDirData & "\zipbmp.jpg"
                        Else
                            img2 = OpenDataDirData & "\textbmp.jpg"

                        End If

                        ' The chosen image file must exist in OpenDataDirData; otherwise opening
                        ' the stream throws and construction fails.
                        Dim fs As New System.IO.FileStream(img2, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                        imgfile = New System.Drawing.Bitmap(fs)
                        fs.Close()
                        Smgr.DrawImage(imgfile, 1, LineSep * s2 + 21)
                        imgfile.Dispose()

                    Else
                        Dim img8 As String
                        Dim img9A As String

                        ' AryFile1(0) is split on "^"; when it starts with "a", it needs at least
                        ' four "^"-ended fields, because arrayList2(3) is read.
                        img8 = AryFile1(0)
                        img9A = img8.Substring(0, 1)


                        Dim arrayList2 As New ArrayList()


                        ii = System.Text.Encoding.UTF8.GetBytes(img8).Length

                        Dim temp2Bytes(ii) As Byte
                        temp2Bytes = System.Text.Encoding.UTF8.GetBytes(img8)
                        arrayList2 = SplitFields(temp2Bytes, 2)

                        If img9A = "a" Then
                            img8 = arrayList2(3) & "\" & s2a
                        Else
                            img8 = "\" & s2a
                        End If
                        img8 = OpenDataDirData & "\directorybmp.jpg"

                        ' Rows whose kind is not "f" always get the directory icon.
                        Dim fs As New System.IO.FileStream(img8, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                        imgfile = New System.Drawing.Bitmap(fs)
                        fs.Close()
                        Smgr.DrawImage(imgfile, 1, LineSep * s2 + 21)
                        imgfile.Dispose()

                        Try
                        Catch ex As Exception
                        End Try
                    End If

                    ' Kind "a" draws the name in dark red at x = 17, then draws field 4, with CR
                    ' LF pairs removed, just after it at x = name width + 19.
                    If s2b = "a" Then
                        sz1 = Smgr.MeasureString(s2a, f)
                        TsC = New SolidBrush(Color.DarkRed)
                        s2b = Sj1(4)
                        For i = 0 To s2b.Length - 1
                            ii = Asc(s2b.Substring(i, 1))
                        Next
                        s2b = s2b.Replace(vbCrLf, "")
                        Smgr.DrawString(s2b, f, TsC, sz1.Width + 19, (LineSep * s2) + 21)


                        Smgr.DrawString(s2a, f, TsC, 19 - 2, LineSep * s2 + 21)


                    Else

                        ' Other kinds draw the name in dark green for files and dark blue
                        ' otherwise, then draw field 2 at x = 330.
                        If s2b = "f" Then
                            TsC = New SolidBrush(Color.DarkGreen)
                        End If

                        Smgr.DrawString(s2a, f, TsC, 19 - 2, (LineSep * s2) + 21)
                        If s2b = "f" Then
                            s2a = Sj1(3)
                            ' Rounds the byte count in field 3 up to whole kilobytes: 1500 gives
                            ' Fix(1.46) = 1, plus 1 for the remainder 476, so "2KB"; 2048 gives
                            ' exactly 2; 0 gives "0KB". Field 3 must be numeric, or CInt throws.
                            i = Fix(CInt(s2a) / 1024)
                            ii = CInt(s2a) Mod 1024
                            If ii > 0 Then
                                i = i + 1
                            End If
                            s2b = Format(i, "###,###,###,##0")
                            s2a = s2b & "KB"
                            sz1 = Smgr.MeasureString(s2a, fm)
                            TsC = New SolidBrush(Color.DarkRed)

                            ' Right-aligns the size so it ends at x = 325, two pixels lower than
                            ' the name.
                            Smgr.DrawString(s2a, fm, TsC, 325 - sz1.Width, LineSep * s2 + 23)

                        End If
                        s2a = Sj1(2)

                        ' Field 2 is drawn with the last brush chosen: dark red after a file size,
                        ' otherwise the name's colour.
                        Smgr.DrawString(s2a, fm, TsC, 330, LineSep * s2 + 23)
                    End If

                End If

            End If
            s2 = s2 + 1

        Next
        ' After the loop s2 is 6, so the closing line sits at y = 18 * 6 + 19 = 127.
        Smgr.DrawLine(Sdr, 0, (LineSep * s2) + 20 - 1, WideNO, (LineSep * s2) + 20 - 1)
        brush1 = New SolidBrush(Color.LightPink)

        ' The header band is repainted in every mode, and its text takes the brush last left in
        ' TsC, which is plain blue when no row was drawn.
        Smgr.FillRectangle(brush1, 0, 0, WideNO, 20)

        Smgr.DrawString(DisPlayNo1(10), Fcd, TsC, 0, 1)

        number = thisnumber
        f.Dispose()
        Smgr.Dispose()

    End Sub
    ''' <summary>
    ''' Loads the image file at Rs1 and paints a scaled copy of the whole image into its own
    ''' top-left 24 by 24 pixels. The returned bitmap keeps the source size and belongs to the
    ''' caller to dispose.
    ''' </summary>
    Public Function Sr(ByVal Rs1 As String) As System.Drawing.Image
        Dim bmp As New Bitmap(Rs1)
        Dim Smgr As Graphics
        Smgr = Graphics.FromImage(bmp)

        Dim rectDest As New Rectangle(0, 0, 24, 24) ' destination rectangle
        Dim w, h As Integer
        w = bmp.Width '  source window
        h = bmp.Height  '  source window
        Dim rectSrc As New Rectangle(0, 0, w, h)
        Smgr.DrawImage(bmp, rectDest, rectSrc, GraphicsUnit.Pixel)
        Smgr.Dispose()
        Smgr = Nothing
        Sr = bmp
    End Function
    ''' <summary>
    ''' Copies the finished Bmp2 at chords; painting happens in the constructor, so call this
    ''' afterwards.
    ''' </summary>
    Public Sub draw(ByVal g As System.Drawing.Graphics)
        g.DrawImage(Bmp2, chords.X, chords.Y)
    End Sub
    ''' <summary>
    ''' Splits bytes on "," (Separator = 1) or "^" (Separator = 2) and keeps empty pieces; bytes after the
    ''' last separator are not returned. For example, "a^b^^c" gives "a", "b", "".
    ''' </summary>
    Public Function SplitFields(ByVal list() As Byte, ByVal Separator As Int16) As ArrayList



        Dim i, ix1 As Integer
        ' With a Separator other than 1 or 2, Dot stays two zero bytes, and the split happens on
        ' zero bytes.
        Dim Dot() As Byte = New Byte(1) {}
        Dim len1 As Integer
        len1 = list.Length

        ' One byte longer than the input, so a piece with no separator at all still fits.
        Dim temp2() As Byte = New Byte(len1) {}


        Dim arr1 As New ArrayList()

        Dim value1 As String

        If Separator = 1 Then
            Dot = System.Text.Encoding.UTF8.GetBytes(",")
        ElseIf Separator = 2 Then
            Dot = System.Text.Encoding.UTF8.GetBytes("^")
        End If

        ix1 = 0
        ' Byte-wise matching works on UTF-8, because the ASCII separators never occur inside a
        ' multi-byte sequence.
        For i = 0 To list.Length - 1
            If list(i) = Dot(0) Then
                ' ix1 counts the bytes gathered since the last separator; zero means an empty
                ' piece, as between two adjacent separators.
                If ix1 = 0 Then
                    value1 = ""
                    arr1.Add(value1)
                Else
                    value1 = System.Text.Encoding.UTF8.GetString(temp2, 0, ix1)
                    arr1.Add(value1)
                End If

                ix1 = 0
            Else
                temp2(ix1) = list(i)
                ix1 = ix1 + 1
            End If
        Next

        SplitFields = arr1



    End Function
End Class
