' Declares a Windows Forms form for a Windows CE device, since its native calls come from coredll.
' It holds the form's controls and menus, FTP connection settings, sockets, counters and text
' buffers kept between events, and declarations of native functions for FTP transfer, battery
' status, memory figures, timing and window scrolling. The constructor builds the controls, and
' Dispose frees the component container before passing control to the base form. The wininet
' functions use a chain of handles: open, then connect, then transfer, then close. The power and
' memory functions fill the sequential-layout classes declared here in place. Option Strict Off
' allows late binding on the fields typed Object and allows implicit narrowing conversions.
Option Strict Off
Option Explicit On
Imports System.Threading
Imports System.IO
Imports System.Runtime.InteropServices
Imports DalderixPhotoDll

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DalderixClient

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Container for components that are not controls. It is Nothing until something is added to
    ''' it, which is why Dispose checks it before disposing.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to this control's events, and those bindings follow the
    ''' field if it is reassigned. Friend makes the control visible across the assembly.
    ''' </summary>
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Several MainMenu instances are declared. A form shows one menu at a time through its Menu
    ''' property, so the active menu can be changed by assigning a different instance.
    ''' </summary>
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem53 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem55 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem56 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem57 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem58 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem59 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem60 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem61 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem62 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem63 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu5 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu2 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem28 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents VScrollBar2 As System.Windows.Forms.VScrollBar
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents MainMenu4 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem23 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem24 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem26 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem29 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem30 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem32 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem33 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem34 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem35 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents MainMenu6 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem27 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem36 As System.Windows.Forms.MenuItem
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents PanelP2 As System.Windows.Forms.Panel
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents MainMenu3 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents PanelP1 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu102 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem106 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem107 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu101 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem101 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem102 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem103 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem104 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem105 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel101 As System.Windows.Forms.Panel
    Friend WithEvents TextBox101 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox103 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox101 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox102 As System.Windows.Forms.TextBox
    Friend WithEvents ListView101 As System.Windows.Forms.ListView
    Friend WithEvents Label105 As System.Windows.Forms.Label
    Friend WithEvents Label104 As System.Windows.Forms.Label
    Friend WithEvents Label103 As System.Windows.Forms.Label
    Friend WithEvents Label102 As System.Windows.Forms.Label
    Friend WithEvents Label101 As System.Windows.Forms.Label
    Friend WithEvents Label106 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem113 As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Every control field stays Nothing until InitializeComponent runs, so no code may touch the
    ''' controls before this call returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The debugger steps over this method instead of stopping inside it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only for an explicit Dispose call, not during finalization. Only then
        ' is it valid to release managed components. AndAlso skips the call when no container was
        ' ever created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs in both cases, so the form's window handle and child controls are
        ' always released.
        MyBase.Dispose(disposing)
    End Sub


    '**************************************************
    ' Start Ftp Client
    '***************************************************

    ' -----------------------------------------------------------------
    ' Structure
    ' -----------------------------------------------------------------
    Dim camera As HtcCamera
    ''' <summary>
    ''' Host, path, user and password for the remote FTP session, kept as plain strings for the life
    ''' of the form.
    ''' </summary>
    Private m_sRemoteHost As String
    Private m_sRemotePath As String
    Private m_sRemoteUser As String

    Private m_sRemotePassword As String

    Private m_sMess As String
    ''' <summary>
    ''' Remote port number. It is an Integer, so it holds any TCP port from 0 to 65535.
    ''' </summary>
    Private m_iRemotePort As Integer
    ''' <summary>
    ''' Byte count kept as form state between calls.
    ''' </summary>
    Private m_iBytes As Integer
    'UPGRADE_NOTE: Socket was upgraded to System.Net.Sockets.Socket.
    Private m_objClientSocket As System.Net.Sockets.Socket
    'UPGRADE_NOTE: Socket was upgraded to System.Net.Sockets.Socket.
    Private m_objClientSocket1 As System.Net.Sockets.Socket
    'UPGRADE_NOTE: Socket was upgraded to System.Net.Sockets.Socket.
    Private m_objClientSocket2 As System.Net.Sockets.Socket
    'UPGRADE_NOTE: Socket was upgraded to System.Net.Sockets.Socket.
    Private m_objClientSocket3 As System.Net.Sockets.Socket

    'UPGRADE_NOTE: Socket was upgraded to System.Net.Sockets.Socket.
    Private m_objClientSocket4 As System.Net.Sockets.Socket
    'UPGRADE_NOTE: Socket was upgraded to System.Net.Sockets.Socket.
    Private m_objClientSocket5 As System.Net.Sockets.Socket

    ''' <summary>
    ''' These server-side sockets stay Nothing until they are assigned.
    ''' </summary>
    Private ServerSocket As System.Net.Sockets.Socket
    Private ServerSocket1 As System.Net.Sockets.Socket
    Private ServerSocket2 As System.Net.Sockets.Socket
    Private ServerSocket1A As System.Net.Sockets.Socket
    Private ServerSocket2A As System.Net.Sockets.Socket
    Private ServerSocket3A As System.Net.Sockets.Socket
    Private ServerSocket4A As System.Net.Sockets.Socket
    Private ServerSocket5A As System.Net.Sockets.Socket
    ''' <summary>
    ''' Address and port text held between calls.
    ''' </summary>
    Private PortIP As String

    ''' <summary>
    ''' Lower bound of the port range used for listening. The span up to ServerPortEnd is 50000 -
    ''' 40500 = 9500.
    ''' </summary>
    Public Const ServerPortstart As Integer = 40500

    ''' <summary>
    ''' Upper bound of the same port range.
    ''' </summary>
    Public Const ServerPortEnd As Integer = 50000

    ''' <summary>
    ''' Field initializers run before the constructor body, so this value is already 40500 when
    ''' InitializeComponent starts.
    ''' </summary>
    Public ServerPortUse As Integer = ServerPortstart

    ' -----------------------------------------------------------------
    ' Private members
    ' -----------------------------------------------------------------
    Private m_iRetValue As Integer
    ' Whether the client has logged in or not
    Private m_bLoggedIn As Boolean
    Private m_sMes As String
    Private m_sReply As String

    ''' <summary>
    ''' Public, so code outside the form can read or set the listening port.
    ''' </summary>
    Public ServerListPort As Integer
    Private SST1 As String
    Private DirString As String
    Private HostDir As String
    ''' <summary>
    ''' Short holds only -32768 to 32767. Any value assigned here must fit that range, or the
    ''' assignment throws an overflow exception.
    ''' </summary>
    Private PortPasv As Short = 0
    Private PortPasv1 As Short = 0

    ''' <summary>
    ''' Block length used for transfers.
    ''' </summary>
    Public Const BLOCK_SIZE As Integer = 512
    ''' <summary>
    ''' Dim at class level declares a Private field. In VB the number in parentheses is the upper
    ''' bound, so this buffer has BLOCK_SIZE + 1 = 513 bytes, indexed 0 to 512.
    ''' </summary>
    Dim m_aBuffer(BLOCK_SIZE) As Byte
    ''' <summary>
    ''' ASCII encoding represents only characters 0 to 127. Any other character is replaced when
    ''' encoding to bytes or decoding from bytes.
    ''' </summary>
    Dim ASCII As System.Text.Encoding = System.Text.Encoding.ASCII

    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so concatenation and length checks work
    ''' before the first assignment.
    ''' </summary>
    Private ComeIps As String = ""

    Dim m_sMessageString As String

    ''' <summary>
    ''' DateTime fields hold DateTime.MinValue until assigned. A time difference taken before
    ''' assignment measures from that minimum.
    ''' </summary>
    Dim StartTime As DateTime

    Dim OverTime As DateTime

    ''' <summary>
    ''' Three distinct tag values, 0, 1 and 2, are stored on ListView items so a click handler can
    ''' tell directories, files and links apart by comparing the tag.
    ''' </summary>
    Public Const INDEX_TAG_DIR As Integer = 0 'ListView Item tags for controlling clicks

    Public Const INDEX_TAG_FILE As Integer = 1

    Public Const INDEX_TAG_LINK As Integer = 2


    ''' <summary>
    ''' Booleans default to False, so no cancellation is pending when the form starts.
    ''' </summary>
    Private m_boolCancelRequested As Boolean 'cancel current file download


    ''' <summary>
    ''' Public, so other code can inspect or join the background thread. It stays Nothing until a
    ''' thread is assigned.
    ''' </summary>
    Public m_clsBackgroundThread As Thread



    ''' <summary>
    ''' Window message number for vertical scrolling, 277 in decimal.
    ''' </summary>
    Public Const WM_VSCROLL As Integer = &H115 '277


    ''' <summary>
    ''' Passed as wParam with WM_VSCROLL, this scroll code moves a control's scroll position to the
    ''' end.
    ''' </summary>
    Public Const SB_BOTTOM As Integer = 7

    Private SendNameSt As String

    Dim Sr25 As StreamReader


    Private Eclo4 As Short

    Dim FillerPos As String = "" 'String read in from file

    ''' <summary>
    ''' In VB.NET, one As clause applies to every name in the list, so both fields are String. The
    ''' same holds for the multi-name declarations below.
    ''' </summary>
    Dim OpenTextDir2, OpenTextDir2b As String

    Dim DataLongA As Integer

    ''' <summary>
    ''' These counters all start at zero.
    ''' </summary>
    Dim AButtomRecord As Integer = 0

    Dim AButtomRecord6 As Integer = 0

    Dim Count As Integer = 0

    Dim Countd1 As Integer = 0

    Dim ButtomRecord As Integer = 0 'Buttom Data ButtomRecord Break

    Dim ButtomRecord6 As Integer = 0

    Dim UpButtom As Integer = 0 'Up Data Up Break

    Dim UpButtom1 As Integer = 0

    Dim CountdA1 As Integer = 0

    Dim ButtomRecordA As Integer = 0 'Buttom Data ButtomRecordA Break

    Dim UpButtomA As Integer = 0 'Up Data UpA Break

    Dim UpButtomA1 As Integer = 0

    Dim Ndate1, Ndate2, Ndate3 As Date

    ''' <summary>
    ''' Long is 64 bits wide in VB.NET.
    ''' </summary>
    Dim A1 As Long

    Dim SMSDelay As Integer

    Private FillerSeqNotext As String

    Private FillerSeqNoJpg As String

    Private Tdate, Tdate1 As Date

    Private Filler, FillerNow, FillerMeText1, FillerNew, FillerMeText As String

    Private TimeOutFile As String

    Private FillerSeq As String

    Private FillerS3 As String

    Private FillerSort, FillerSort1, FillerSort2 As String

    Private FillerSeqSearch As String

    Private Tab2, Tab21 As Integer

    ''' <summary>
    ''' Typed Object and used late-bound, which Option Strict Off permits. Member access on these
    ''' fields is resolved only at run time.
    ''' </summary>
    Private OpenedBy, Tab4, Tab5, SavedValuesFor, Tab8, Tab9 As Object

    Private Dc1 As Integer

    ''' <summary>
    ''' Also Object, so arithmetic on these values is late-bound as well.
    ''' </summary>
    Private PAllcount, Pcount As Object

    Private DgId1 As Integer

    ''' <summary>
    ''' Six Integer fields that share one declaration.
    ''' </summary>
    Private LView1, LView2, LView3, LView4, LGrid1, LPos1 As Integer

    Private Sitem3 As Integer

    Private Buttonpress As Boolean

    Private FillerSt As String

    Private FillerS33 As String

    Private Upbot As Short = 0

    Private UpbotBoolen As Short = 0 'IF back boolen =1

    Private Loading As Boolean

    ''' <summary>
    ''' XRate is a Double, but YRate is an Object, so arithmetic between the two goes through late
    ''' binding.
    ''' </summary>
    Private XRate As Double

    Private YRate As Object

    Private GotNo1 As Short

    Private SendNo As Short

    Private OpenTextDir1a, OpenTextDir1b As String

    Private FillerWriteSeqNo As String

    Private ErrorST As String

    Private MessageBody As String

    Private FillerDirName As String

    Private FillerDir As String

    Private FillerDir0, FillerDir1, FillerDir1a, FillerDir1b As String

    Private FillerS4 As String

    Private DirS2, DirS0 As String

    Private EditFillerText, EditFillerText1 As String

    Private FillerSt3 As String

    Private FillerSt4 As String

    Private OpenTextDir1 As String

    ''' <summary>
    ''' Matches the Win32 error code for an unsupported request.
    ''' </summary>
    Private Const ERROR_NOT_SUPPORTED As Integer = 50
    ''' <summary>
    ''' Matches the Win32 error code that buffer-filling functions such as
    ''' InternetGetLastResponseInfo report when the supplied buffer is too small.
    ''' </summary>
    Private Const ERROR_INSUFFICIENT_BUFFER As Integer = 122

    ''' <summary>
    ''' Returns a millisecond counter as a signed Integer. Past 2147483647 ms, about 24.8 days of
    ''' uptime, the value reads as negative.
    ''' </summary>
    Public Declare Function timeGetTime Lib "winmm.dll" () As Integer
    ''' <summary>
    ''' Declared as a class rather than a structure, so passing it ByVal gives native code a pointer
    ''' to its fields. With sequential layout and natural alignment, the four Bytes take offsets 0
    ''' to 3 and BatteryLifeTime starts at 4. BackupBatteryLifeTime starts at 16 and
    ''' BatteryChemistry sits at 52, padded to a total of 56 bytes. Field order and widths must not
    ''' change.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
Public Class SYSTEM_POWER_STATUS_EX

        Public ACLineStatus As Byte
        Public BatteryFlag As Byte
        Public BatteryLifePercent As Byte
        Public Reserved1 As Byte
        Public BatteryLifeTime As System.UInt32
        Public BatteryFullLifeTime As System.UInt32
        Public Reserved2 As Byte
        Public BackupBatteryFlag As Byte
        Public BackupBatteryLifePercent As Byte
        Public Reserved3 As Byte
        Public BackupBatteryLifeTime As System.UInt32
        Public BackupBatteryFullLifeTime As System.UInt32
        Public BatteryVoltage As System.UInt32
        Public BatteryCurrent As System.UInt32
        Public BatteryAverageCurrent As System.UInt32
        Public BatteryAverageInterval As System.UInt32
        Public BatterymAHourConsumed As System.UInt32
        Public BatteryTemperature As System.UInt32
        Public BackupBatteryVoltage As System.UInt32
        Public BatteryChemistry As Byte

    End Class

    ''' <summary>
    ''' Follows the same layout as SYSTEM_POWER_STATUS_EX up to BatteryChemistry at offset 52.
    ''' Padding then puts BatteryStateOfHealth at 56, and BatteryPresent ends the class at 72 bytes.
    ''' That total is the value the dwLen argument describes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
Public Class SYSTEM_POWER_STATUS_EX2
        ' "Original" members
        Public ACLineStatus As Byte
        Public BatteryFlag As Byte
        Public BatteryLifePercent As Byte
        Public Reserved1 As Byte
        Public BatteryLifeTime As UInt32
        Public BatteryFullLifeTime As UInt32
        Public Reserved2 As Byte
        Public BackupBatteryFlag As Byte
        Public BackupBatteryLifePercent As Byte
        Public Reserved3 As Byte
        Public BackupBatteryLifeTime As UInt32
        Public BackupBatteryFullLifeTime As UInt32
        Public BatteryVoltage As UInt32
        Public BatteryCurrent As UInt32
        Public BatteryAverageCurrent As UInt32
        Public BatteryAverageInterval As UInt32
        Public BatterymAHourConsumed As UInt32
        Public BatteryTemperature As UInt32
        Public BackupBatteryVoltage As UInt32
        Public BatteryChemistry As Byte
        ' New members
        Public BatteryStateOfHealth As UInt32
        Public BatteryFullChargedCapacity As UInt32
        Public BatteryRemainingCapacity As UInt32
        ''' <summary>
        ''' This member is the only signed 32-bit one in the class.
        ''' </summary>
        Public BatteryPresent As Int32
    End Class

    ''' <summary>
    ''' Eight 4-byte Integer fields, 32 bytes in all. They are signed, so any figure above
    ''' 2147483647 bytes reads as negative.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Class MEMORYSTATUS
        Public dwLength As Integer
        Public dwMemoryLoad As Integer
        Public dwTotalPhys As Integer
        Public dwAvailPhys As Integer
        Public dwTotalPageFile As Integer
        Public dwAvailPageFile As Integer
        Public dwTotalVirtual As Integer
        Public dwAvailVirtual As Integer
    End Class

    ''' <summary>
    ''' The three ByRef arguments receive page counts and the page size. Bytes are pages times page
    ''' size, for example 1024 pages × 4096 = 4194304 bytes.
    ''' </summary>
    <DllImport("CoreDll.dll", EntryPoint:="GetSystemMemoryDivision")> _
    Public Shared Function GetSystemMemoryDivision(ByRef lpdwStorePages As Integer, ByRef lpdwRamPages As Integer, ByRef lpdwPageSize As Integer) As Integer
    End Function

    ''' <summary>
    ''' Fills the passed class in place. Like other Win32 BOOL results, the return value is nonzero
    ''' on success.
    ''' </summary>
    <DllImport("coredll", EntryPoint:="GetSystemPowerStatusEx")> _
    Public Shared Function GetSystemPowerStatusEx(ByVal lpSystemPowerStatus As SYSTEM_POWER_STATUS_EX, ByVal fUpdate As Boolean) As Integer
    End Function

    ''' <summary>
    ''' dwLen must equal the byte size of the class passed in, 72 by the layout above. A wrong
    ''' length makes native code read or write past the fields.
    ''' </summary>
    <DllImport("coredll", EntryPoint:="GetSystemPowerStatusEx2")> _
    Public Shared Function GetSystemPowerStatusEx2(ByVal lpSystemPowerStatus As SYSTEM_POWER_STATUS_EX2, ByVal dwLen As Integer, ByVal fUpdate As Boolean) As Integer
    End Function

    ''' <summary>
    ''' The output goes into the byte array, and lpBytesReturned receives how many bytes were
    ''' written. Pass IntPtr.Zero with size 0 when there is no input.
    ''' </summary>
    Public Declare Function KernelIoControl Lib "CoreDll.dll" (ByVal dwIoControlCode As Integer, ByVal lpInBuf As System.IntPtr, ByVal nInBufSize As Integer, ByVal lpOutBuf() As Byte, ByVal nOutBufSize As Integer, ByRef lpBytesReturned As Integer) As Boolean

    ''' <summary>
    ''' Wininet handles are held as Integer, which is 32 bits wide. SetLastError lets
    ''' Marshal.GetLastWin32Error read the failure reason right after a False result.
    ''' </summary>
    <DllImport("wininet.dll", EntryPoint:="FtpSetCurrentDirectory", SetLastError:=True)> _
    Private Shared Function FtpSetCurrentDirectory(ByVal hConnect As Integer, ByVal lpszDirectory As String) As Boolean
    End Function

    ''' <summary>
    ''' Takes the handle from InternetOpen and returns a session handle, or 0 on failure. That
    ''' session handle feeds FtpSetCurrentDirectory, FtpPutFile and FtpGetFile.
    ''' </summary>
    <DllImport("wininet.dll", EntryPoint:="InternetConnect", SetLastError:=True)> _
    Private Shared Function InternetConnect(ByVal hInternet As Integer, ByVal lpszServerName As String, ByVal nServerPort As Integer, ByVal lpszUserName As String, ByVal lpszPassword As String, ByVal dwService As Integer, ByVal dwFlags As Integer, ByVal dwContext As Integer) As Integer
    End Function

    ''' <summary>
    ''' Uploads a local file to a remote name through the session handle and returns False on
    ''' failure.
    ''' </summary>
    <DllImport("wininet.dll", EntryPoint:="FtpPutFile", SetLastError:=True)> _
    Private Shared Function FtpPutFile(ByVal hFtpSession As Integer, ByVal lpszLocalFile As String, ByVal lpszRemoteFile As String, ByVal dwFlags As Integer, ByVal dwContext As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Downloads a remote file. With fFailIfExists set to True, an existing local file makes the
    ''' call fail instead of being overwritten.
    ''' </summary>
    <DllImport("wininet.dll", EntryPoint:="FtpGetFile", SetLastError:=True)> _
    Private Shared Function FtpGetFile(ByVal hFtpSession As Integer, ByVal lpszRemoteFile As String, ByVal lpszNewFile As String, ByVal fFailIfExists As Boolean, ByVal dwFlagsAndAttributes As Integer, ByVal dwFlags As Integer, ByVal dwContext As Integer) As Boolean
    End Function

    ''' <summary>
    ''' The StringBuilder needs capacity before the call, and lpdwBufferLength carries that capacity
    ''' in and the text length out. A buffer that is too small gives False and
    ''' ERROR_INSUFFICIENT_BUFFER.
    ''' </summary>
    <DllImport("wininet.dll", EntryPoint:="InternetGetLastResponseInfo", SetLastError:=True)> _
    Private Shared Function InternetGetLastResponseInfo(ByRef lpdwError As Integer, ByVal lpszBuffer As System.Text.StringBuilder, ByRef lpdwBufferLength As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Session handles should be closed before the InternetOpen handle they came from.
    ''' </summary>
    <DllImport("wininet.dll", EntryPoint:="InternetCloseHandle", SetLastError:=True)> _
    Private Shared Function InternetCloseHandle(ByVal hInternet As Integer) As Boolean
    End Function

    ''' <summary>
    ''' First link in the wininet chain. A zero result means no later call can succeed.
    ''' </summary>
    <DllImport("wininet.dll", EntryPoint:="InternetOpen", SetLastError:=True)> _
    Private Shared Function InternetOpen(ByVal sAgent As String, ByVal lAccessType As Integer, ByVal sProxyName As String, ByVal sProxyBypass As String, ByVal lFlags As Integer) As Integer
    End Function

    ''' <summary>
    ''' Fills the passed MEMORYSTATUS instance in place.
    ''' </summary>
    <DllImport("CoreDll.dll", EntryPoint:="GlobalMemoryStatus")> _
    Public Shared Sub GlobalMemoryStatus(ByVal lpBuffer As MEMORYSTATUS)
    End Sub

    ''' <summary>
    ''' Returns the window handle that has keyboard focus. That handle can be given to SendMessage,
    ''' for example with WM_VSCROLL and SB_BOTTOM.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetFocus")> _
    Public Shared Function GetFocus() As System.IntPtr
    End Function

    ''' <summary>
    ''' Delivers the message synchronously and returns the target window's result.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="SendMessage")> _
    Public Shared Function SendMessage(ByVal hWnd As System.IntPtr, ByVal Message As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    End Function

    Dim Str As String


    ''' <summary>
    ''' A VB upper bound of 10 gives 11 slots, indexed 0 to 10, each Nothing until filled.
    ''' </summary>
    Public DataDrawNo(10) As DataDraw1

    ''' <summary>
    ''' Also 11 slots, indexed 0 to 10.
    ''' </summary>
    Public DataDrawNo1(10) As DataDraw2


    Private WriteSendText As String


    ''' <summary>
    ''' Initialised to empty strings, so appending text works from the first write.
    ''' </summary>
    Private WriteFileTextTrue As String = ""

    Private WriteFileText As String = ""

    ''' <summary>
    ''' Sequence number and size counters for file writing all start at zero.
    ''' </summary>
    Private WriteFileSeqno As Integer = 0

    Private WriteFileSize As Integer = 0

    Private WriteFileTotalSize As Integer = 0

    Private WriteFileTotalSize1 As Integer = 0

    Private Dot4 As Short


    Private DataSeqNo As Integer

    Private DataLong As Integer

    Private DataSeqNo4 As Integer

    Private DataLong4 As Integer

    Private TimeT3 As Integer

    ''' <summary>
    ''' Both byte arrays are Nothing until assigned, so their Length cannot be read before then.
    ''' </summary>
    Private LocalMarks, RemoteMarks As Byte()

    Private Eclo11 As Short

    ''' <summary>
    ''' StreamReader kept as form state. It stays open across calls until it is closed.
    ''' </summary>
    Dim Sr23 As StreamReader

End Class
