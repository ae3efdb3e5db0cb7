Imports System.Reflection

''' <summary>
''' What the tests share: the program's form as the start makes it, with a trial that started
''' daysAgo days ago (no key), free ports and folders, taps on the panes, and waiting.
''' </summary>
Public Module Helpers
    Public Function NewClient(Optional ByVal daysAgo As Integer = 0) As DalderixClient
        StartTrial(daysAgo)
        Dim F As New DalderixClient()
        F.Show()
        Return F
    End Function

    Public Sub StartTrial(ByVal daysAgo As Integer)
        Dim Key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\DalderixFTP\subkey")
        Key.SetValue("key", "")
        Key.SetValue("date", Now.AddDays(-daysAgo).ToString("yyyyMMdd"))
        Key.Close()
    End Sub

    ''' <summary>Stop Server, once a session that just ended has had its restart.</summary>
    Public Sub StopServer(ByVal S As DalderixClient)
        WaitFor(Function() False, 1)
        S.MenuItem104.PerformClick()
        WaitFor(Function() False, 0.5)
        S.Close()
    End Sub

    Public Function FreePort() As Integer
        Dim Listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Listener.Start()
        FreePort = CType(Listener.LocalEndpoint, Net.IPEndPoint).Port
        Listener.Stop()
    End Function

    Public Function NewFolder() As String
        NewFolder = Path.Combine(Path.GetTempPath(), "ValvoDexTests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(NewFolder)
    End Function

    ''' <summary>The device form of a local path, as the local pane builds it.</summary>
    Public Function DevicePath(ByVal LocalPath As String) As String
        Return LocalPath.Replace("/", "\")
    End Function

    ''' <summary>A tap on row 0 to 5 of a pane, raised as the control raises MouseDown.</summary>
    Public Sub Tap(ByVal Pane As Control, ByVal Row As Integer)
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Pane, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 10, 29 + 18 * Row, 0)})
    End Sub

    Public Function WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Double = 15) As Boolean
        Dim Until As Date = Now.AddSeconds(Seconds)
        Do Until Condition() OrElse Now > Until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Return Condition()
    End Function

    ''' <summary>Whether a socket listens on the port of 127.0.0.1, as /proc/net/tcp tells.</summary>
    Public Function Listens(ByVal Port As Integer) As Boolean
        Return File.ReadAllLines("/proc/net/tcp").Skip(1).Select(Function(Line) Line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)).Any(Function(Fields) Fields(1) = "0100007F:" & Port.ToString("X4") AndAlso Fields(3) = "0A")
    End Function

    ''' <summary>
    ''' Menu > Connect from a new form, answering Yes to the charge question; Messages keeps what
    ''' the message boxes said.
    ''' </summary>
    Public Messages As List(Of String)

    Public Function Connect(ByVal Port As Integer, ByVal User As String, ByVal Password As String) As DalderixClient
        Dim F As DalderixClient = NewClient()
        F.TextBox1.Text = "127.0.0.1"
        F.TextBox2.Text = Port.ToString
        F.TextBox3.Text = User
        F.TextBox4.Text = Password
        Click(F.MenuItem18, DialogResult.Yes)
        Return F
    End Function

    ''' <summary>Clicks a menu item and answers its message boxes; Messages keeps their texts.</summary>
    Public Sub Click(ByVal Item As MenuItem, Optional ByVal Answer As DialogResult = DialogResult.Yes)
        Using Boxes As New MessageAnswer(Answer)
            Item.PerformClick()
            Messages = Boxes.Texts
        End Using
    End Sub

    Public Function Listing() As String
        Return String.Join("|", AryFile1.ToArray().Select(Function(Entry) CStr(Entry).Split("^"c)(0)).OrderBy(Function(Name) Name))
    End Function
End Module

''' <summary>
''' Answers every message box that opens while it lives with the given button, and keeps the texts.
''' </summary>
Public Class MessageAnswer
    Implements IDisposable
    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly Answer As DialogResult
    Private WithEvents Clock As New Timer With {.Interval = 100}

    Public Sub New(Optional ByVal Answer As DialogResult = DialogResult.OK)
        Me.Answer = Answer
        Clock.Start()
    End Sub

    Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
        For Each Box As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Box.GetType().Name = "MessageBoxForm" AndAlso Box.DialogResult = DialogResult.None Then
                Texts.Add(CStr(Box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Box)))
                Box.DialogResult = Answer
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Clock.Dispose()
    End Sub
End Class

''' <summary>
''' Debian's pyftpdlib on 127.0.0.1, user "u", password "p", over a new folder holding a.txt,
''' b.bin, old.txt (from 2020), sub\c.txt and the empty folder top. With Summary, each listing
''' begins with the line "total 1", as many servers' listings do.
''' </summary>
Public Class PyFtpd
    Implements IDisposable
    Public ReadOnly Port As Integer = FreePort()
    Public ReadOnly Root As String = NewFolder()
    Private ReadOnly Server As Process

    Public Sub New(Optional ByVal Summary As Boolean = False)
        Dim Program As String = "-m pyftpdlib"
        If Summary Then
            Program = Path.Combine(NewFolder(), "summary.py")
            File.WriteAllText(Program, "from pyftpdlib import filesystems" & vbLf & "from pyftpdlib.__main__ import main" & vbLf &
                              "List = filesystems.AbstractedFS.format_list" & vbLf &
                              "filesystems.AbstractedFS.format_list = lambda self, *args: iter([b'total 1\r\n'] + list(List(self, *args)))" & vbLf & "main()" & vbLf)
        End If
        File.WriteAllText(Path.Combine(Root, "a.txt"), "hello")
        File.WriteAllBytes(Path.Combine(Root, "b.bin"), Enumerable.Range(0, 5000).Select(Function(i) CByte(i Mod 251)).ToArray())
        File.WriteAllText(Path.Combine(Root, "old.txt"), "old")
        File.SetLastWriteTime(Path.Combine(Root, "old.txt"), New Date(2020, 1, 2))
        Directory.CreateDirectory(Path.Combine(Root, "sub"))
        File.WriteAllText(Path.Combine(Root, "sub", "c.txt"), "inner")
        Directory.CreateDirectory(Path.Combine(Root, "top"))
        Server = Process.Start("/bin/sh", String.Format("-c ""exec /usr/bin/python3 {2} -i 127.0.0.1 -p {0} -w -d {1} -u u -P p 2>/dev/null""", Port, Root, Program))
        WaitFor(Function() Listens(Port))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Kill()
        Server.WaitForExit()
    End Sub
End Class
