Imports OpenNETCF
Imports OpenNETCF.Drawing.Imaging
Imports OpenNETCF.Threading


Imports System.Drawing.Imaging
Imports DalderixPhotoDll
Imports System.Runtime.InteropServices
Imports System.IO

Public Class DataDraw1

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Public Structure SHFILEINFO
        Public hIcon As IntPtr ' : icon 
        Public iIcon As Integer ' : icoIndex 
        Public dwAttributes As Integer ' : SFGAO_ flags 
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
        Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> _
        Public szTypeName As String

    End Structure


    Private nIndex = 0
    <DllImport("coredll", EntryPoint:="SHGetFileInfo", SetLastError:=True, charset:=CharSet.Unicode, ExactSpelling:=True)> _
    Public Shared Function SHGetFileInfo(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszPath As String _
                                         , ByVal dwFileAttributes As Integer _
                                         , ByRef psfi As SHFILEINFO _
                                         , ByVal cbFileInfo As Integer _
                                         , ByVal uFlags As Integer) As IntPtr

    End Function

    <DllImport("coredll", SetLastError:=True)> _
    Public Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Boolean
    End Function

    Private Const SHGFI_ICON As Integer = &H100
    Private Const SHGFI_SMALLICON As Integer = &H1
    Private Const SHGFI_LARGEICON As Integer = &H0


    Public Position As Integer = 0
    Public number As Integer
    Public Sub New(ByVal thisnumber As Integer)
        Dim g As Graphics
        g = Graphics.FromImage(Bmp1)
        Dim Mfont As New Font("Arial", 9, FontStyle.Regular)
        f = New Font("Arial", 12, FontStyle.Regular)
        Dim f3 As New Font("Arial", 14, FontStyle.Regular)
        Dim br As New SolidBrush(Color.Blue)
        Dim bs As Pen = New Pen(Color.Red)
        Dim Bs2 As Pen = New Pen(Color.LightPink)
        Dim t1 As String
        Dim b As Bitmap = New Bitmap(16, 16)

        Dim FileInfo As New SHFILEINFO
        ' Pre-filled to the SizeConst lengths, 260 and 80, of the marshalled fixed strings.
        FileInfo.szDisplayName = New String(Chr(0), 260)
        FileInfo.szTypeName = New String(Chr(0), 80)
        Dim hr1 As IntPtr
        Dim mlen As Integer
        If LineNOa1 = 1 Then g.FillRectangle(New SolidBrush(Color.White), 0, 0, WideNO, SubWideNO)
        Dim d1 As String
        Dim d2 As String

        Dim Dis(55) As String
        Dim da1(20) As String
        Dim dw(20) As Short
        Dim j As Short = 0
        Dim b1 As SolidBrush = New SolidBrush(Color.Black)
        Dim WideCount As Short = 18
        j = 0
        Dim nn As Integer = 0
        ' Six rows, each WideCount (18) pixels tall below a 20-pixel header. Row j has its
        ' separator at y = 18*j + 20, so row 2 sits at y = 56 and its contents start at y = 57.
        For inum As Short = thisnumber To thisnumber + 5
            ' LineNOa1 = 1 redraws all six rows. LineNOa1 = 2 redraws only rows Hz1 and Hz2: the
            ' Hz1 row is cleared to white and the Hz2 row can be highlighted.
            If LineNOa1 = 1 Or (LineNOa1 = 2 And (inum = Hz1 Or inum = Hz2)) Then
                If LineNOa1 = 2 And (inum = Hz1) And (Hz1 <> Hz2) Then
                    b1 = New SolidBrush(Color.White)
                    g.FillRectangle(b1, 0, CShort(WideCount * j) + 21, WideNO, WideCount - 1)

                End If
                g.DrawLine(bs, 0, CShort(WideCount * j) + 20, WideNO, CShort(WideCount * j) + 20)
                If DisPlayNo(inum) <> "" Then
                    nn = nn + 1
                    Dim d3 As String = DisPlayNo(inum)
                    Dim dp1 As Integer = 0
                    Dim dp2 As Integer = 0
                    Dim dz1 As Integer = 0
                    Dim dz As Integer
                    ' Fields that this row does not give stay empty, not the last row's.
                    For a As Short = 0 To 55
                        Dis(a) = ""
                    Next
                    ' Split the row on "^" into Dis(0), Dis(1), and so on. Text after the last
                    ' caret is dropped, and at most 50 fields (0 to 49) are read. "x^^y" gives "x"
                    ' and "".
                    Do
                        dz = d3.IndexOf("^", dp1)
                        If dz >= 0 Then
                            If (dz = dp1) Then
                                Dis(dz1) = ""
                            Else
                                Dis(dz1) = d3.Substring(dp1, dz - dp1)
                            End If
                            dz1 += 1
                            dp1 = dz + 1
                        End If

                    Loop While dz >= 0 And dz1 <= 49
                    br = New SolidBrush(Color.DarkBlue)
                    Dim sz1 As SizeF = g.MeasureString(d1, f)
                    Dim sz2 As SizeF = g.MeasureString(d2, f)
                    ' Dis(0) = "B" fills the row light blue, but on a partial redraw only for the
                    ' Hz2 row.
                    If Dis(0) = "B" AndAlso (LineNOa1 = 1 Or (LineNOa1 = 2 And inum = Hz2)) Then
                        b1 = New SolidBrush(Color.LightBlue)
                        g.FillRectangle(b1, 0, CShort(WideCount * j) + 21, WideNO, WideCount - 1) 'DarkSeaGreen
                    End If
                    ' Dis(5) = "S" draws a pink triangle from x = 19 to 26. Each vertical line is
                    ' 2 pixels shorter than the last, 16 pixels high down to 2.
                    If Dis(5) = "S" Then
                        Dim i As Integer = 19
                        Dim i1 As Integer = 1
                        Do

                            g.DrawLine(Bs2, i, CShort(WideCount * j) + 20 + i1, i, CShort(WideCount * j) + 20 + (WideCount - i1))
                            i += 1
                            i1 += 1
                        Loop While (i1 * 2 + 1) < WideCount

                    End If
                    ' The first character of Dis(1) is the row type ("f" is a file, "a" draws
                    ' Dis(4) after the name), and the rest is the name. An empty Dis(1) throws
                    ' here.
                    d1 = Dis(1) : d2 = d1.Substring(0, 1) : d1 = Trim(d1.Substring(1)) : Dim d1a As String = d1
                    If d2 = "f" Then
                        t1 = AryFile(0)
                        Dim t3 As String = t1.Substring(0, 1)
                        Dim tgg As New ArrayList
                        Dim llTemp As Integer
                        llTemp = System.Text.Encoding.UTF8.GetBytes(t1).Length
                        Dim t4(llTemp) As Byte
                        t4 = System.Text.Encoding.UTF8.GetBytes(t1)
                        tgg = SplitFields(t4, 2)
                        ' When AryFile(0) starts with "a", the directory is its fourth caret
                        ' field. That needs at least four carets, because text after the last one
                        ' is dropped. Otherwise the name is taken from the root.
                        If t3 = "a" Then t1 = tgg.Item(3) & "\" & d1 Else t1 = "\" & d1
                        tgg.Clear()

                        hr1 = SHGetFileInfo(t1, 0, FileInfo, Marshal.SizeOf(FileInfo), SHGFI_ICON Or SHGFI_SMALLICON)

                        ' A failed call gives no icon; the icon the shell made is destroyed once drawn.
                        If hr1 <> IntPtr.Zero Then
                            Dim icon1 As System.Drawing.Icon = System.Drawing.Icon.FromHandle(FileInfo.hIcon)
                            g.DrawIcon(icon1, 1, CShort(WideCount * j) + 21)
                            DestroyIcon(FileInfo.hIcon)
                            icon1 = Nothing : hr1 = Nothing
                        End If
                    Else
                        t1 = AryFile(0)
                        Dim t3 As String = t1.Substring(0, 1)
                        Dim tgg As New ArrayList
                        Dim llTemp As Integer
                        llTemp = System.Text.Encoding.UTF8.GetBytes(t1).Length
                        Dim t4(llTemp) As Byte
                        t4 = System.Text.Encoding.UTF8.GetBytes(t1)
                        tgg = SplitFields(t4, 2)
                        If t3 = "a" Then t1 = tgg.Item(3) & "\" & d1 Else t1 = "\" & d1
                        tgg.Clear()

                        hr1 = SHGetFileInfo(t1, 0, FileInfo, Marshal.SizeOf(FileInfo), SHGFI_ICON Or SHGFI_SMALLICON)

                        ' A failed call gives no icon; the icon the shell made is destroyed once drawn.
                        If hr1 <> IntPtr.Zero Then
                            Dim icon1 As System.Drawing.Icon = System.Drawing.Icon.FromHandle(FileInfo.hIcon)
                            g.DrawIcon(icon1, 1, CShort(WideCount * j) + 21)
                            DestroyIcon(FileInfo.hIcon)
                            icon1 = Nothing : hr1 = Nothing
                        End If

                    End If

                    Dim hh As Integer
                    If d2 = "a" Then
                        sz1 = g.MeasureString(d1, f)
                        br = New SolidBrush(Color.DarkRed)
                        d2 = Dis(4)
                        g.DrawString(d2, f, br, sz1.Width + 19, CShort(WideCount * j) + 21)
                        g.DrawString(d1, f, br, 17, CShort(WideCount * j) + 21)

                    Else
                        If d2 = "f" Then br = New SolidBrush(Color.DarkGreen)

                        g.DrawString(d1, f, br, 17, CShort(WideCount * j) + 21)

                        If d2 = "f" Then
                            d1 = Dis(3)
                            ' Bytes are rounded up to whole KB: 1500 bytes gives 1 plus 1 for the
                            ' remainder, so "2KB". A zero size shows "0KB".
                            hh = Fix(CInt(d1) / 1024)
                            mlen = CInt(d1) Mod 1024
                            If mlen > 0 Then hh = hh + 1
                            d2 = Format(hh, "###,###,###,##0")
                            d1 = d2 & "KB"
                            sz1 = g.MeasureString(d1, Mfont)
                            br = New SolidBrush(Color.DarkRed)
                            ' Right-aligned so the size text ends at x = 325, just left of the
                            ' date at 330.
                            g.DrawString(d1, Mfont, br, 325 - sz1.Width, CShort(WideCount * j) + 23)
                        End If
                        d1 = Dis(2)
                        g.DrawString(d1, Mfont, br, 330, CShort(WideCount * j) + 23)
                    End If

                    ' IndexOf > 0 matches the extension anywhere after the first character, so
                    ' "a.jpg.txt" also gets a thumbnail.
                    If d1a.ToLower.IndexOf(".jpg") > 0 Or d1a.ToLower.IndexOf(".bmp") > 0 Or d1a.ToLower.IndexOf(".png") > 0 Or d1a.ToLower.IndexOf(".2bp") > 0 Or d1a.ToLower.IndexOf(".gif") > 0 Then
                        t1 = AryFile(0)
                        Dim t3 As String = t1.Substring(0, 1)
                        Dim tgg As New ArrayList
                        Dim llTemp As Integer
                        llTemp = System.Text.Encoding.UTF8.GetBytes(t1).Length
                        Dim t4(llTemp) As Byte
                        t4 = System.Text.Encoding.UTF8.GetBytes(t1)
                        tgg = SplitFields(t4, 2)
                        If t3 = "a" Then t1 = tgg.Item(3) & "\" & d1a Else t1 = "\" & d1a
                        tgg.Clear()
                        If System.IO.File.Exists(t1) Then
                            Dim rect1 As Rectangle = New Rectangle(208, CShort(WideCount * j) + 21, 16, 16)
                            Dim bsa As FileStream = Nothing
                            Try
                                bsa = New FileStream(t1, System.IO.FileMode.Open, IO.FileAccess.Read)
                                Dim img As Bitmap

                                ' Only files under 100200 bytes are decoded and scaled into the
                                ' 16x16 box at x = 208. Larger ones show a placeholder image from
                                ' OpenDataDirData.
                                If bsa.Length < 100200 Then

                                    img = New Bitmap(bsa)
                                    Dim rect_orig As New Rectangle(0, 0, img.Width, img.Height)
                                    g.DrawImage(img, rect1, rect_orig, GraphicsUnit.Pixel)
                                    img.Dispose()
                                Else
                                    Dim fs As New FileStream(OpenDataDirData & "\morethan10016.jpg", FileMode.Open, FileAccess.Read)
                                    b = New Bitmap(fs)
                                    fs.Close()
                                    g.DrawImage(b, 208, CShort(WideCount * j) + 21)
                                    b.Dispose()
                                End If

                                bsa.Close()

                                img = Nothing
                            Catch eee As Exception
                                If Not bsa Is Nothing Then bsa.Close()
                            End Try
                        End If

                    End If

                End If
            End If

            j += 1
        Next
        ' After the loop j is 6, so this closes the last row at y = 128.
        g.DrawLine(bs, 0, CShort(WideCount * j) + 20 - 0, WideNO, CShort(WideCount * j) + 20 - 0)
        b1 = New SolidBrush(Color.LightGray)
        ' The header band is drawn last, so it covers the top 20 pixels and shows DisPlayNo(10).
        g.FillRectangle(b1, 0, 0, WideNO, 20)
        g.DrawString(DisPlayNo(10), f3, br, 0, 1)
        number = thisnumber
        ' f belongs to this constructor only. The Arial font from the start replaced the field's
        ' initial font and is disposed here.
        f.Dispose()
        g.Dispose()
    End Sub
    Dim f As New Font("Impact", 14, FontStyle.Regular)
    ''' <summary>
    ''' Rs1 is an image file path. The scaled copy is painted into the top-left 24x24 area of the
    ''' loaded bitmap itself.
    ''' </summary>
    Public Function Sr(ByVal Rs1 As String) As Image
        Dim img As New Bitmap(Rs1)
        Dim g As Graphics = Graphics.FromImage(img)
        Dim rect_dest As New Rectangle(0, 0, 24, 24)

        'read the Width of Image 
        Dim w = img.Width

        'read the Height of Image 
        Dim h = img.Height

        'rect_orig - rectangle in original image 
        Dim rect_orig As New Rectangle(0, 0, w, h)

        'draw the image 
        g.DrawImage(img, rect_dest, rect_orig, GraphicsUnit.Pixel)
        g.Dispose() : g = Nothing
        Return img

    End Function


    Dim chords As New Point()
    Public Sub setLocation(ByVal thisPosition As Integer)
        Position = thisPosition
    End Sub
    ''' <summary>
    ''' Copies the shared Bmp1 onto g at chords, which stays at (0, 0).
    ''' </summary>
    Public Sub draw(ByVal g As Graphics)
        g.DrawImage(Bmp1, chords.X, chords.Y)

    End Sub
    ''' <summary>
    ''' Splits UTF-8 bytes on "," (Separator = 1) or "^" (Separator = 2). Splitting bytes is valid because
    ''' these ASCII bytes never occur inside multibyte characters. Empty fields become "", and bytes
    ''' after the last separator are dropped: "x^^y^z" gives "x", "", "y".
    ''' </summary>
    Public Function SplitFields(ByVal list() As Byte, ByVal Separator As Short) As ArrayList
        Dim dot(1) As Byte

        Dim llTemp As Integer
        llTemp = list.Length
        Dim dse(llTemp) As Byte
        Dim i As Integer
        Dim durl As String
        Dim lit As ArrayList = New ArrayList()

        If Separator = 1 Then
            dot = System.Text.Encoding.UTF8.GetBytes(",")
        ElseIf Separator = 2 Then
            dot = System.Text.Encoding.UTF8.GetBytes("^")
        End If
        Dim index As Integer = 0
        For i = 0 To list.Length - 1

            If (list(i) = dot(0)) Then
                If index = 0 Then
                    durl = ""
                    lit.Add(durl)
                Else
                    durl = System.Text.Encoding.UTF8.GetString(dse, 0, index)
                    lit.Add(durl)
                End If

                index = 0
            Else


                dse(index) = list(i)
                index = index + 1

            End If

        Next


        Return lit
    End Function

End Class
