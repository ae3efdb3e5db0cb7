' Stand-in for the device framework OpenNETCF (not on NuGet): only the members that ValvoDex
' calls. The registry hands on to Microsoft.Win32's registry, which Mono keeps on disk, and
' Process.Start hands on to System.Diagnostics.Process with the device path made a local one.
Namespace OpenNETCF.Win32
    Public NotInheritable Class Registry
        Public Shared ReadOnly LocalMachine As New RegistryKey(Microsoft.Win32.Registry.LocalMachine)
        Public Shared ReadOnly CurrentUser As New RegistryKey(Microsoft.Win32.Registry.CurrentUser)
    End Class

    Public Class RegistryKey
        Private ReadOnly Key As Microsoft.Win32.RegistryKey

        Friend Sub New(ByVal Key As Microsoft.Win32.RegistryKey)
            Me.Key = Key
        End Sub

        Private Shared Function Wrap(ByVal Key As Microsoft.Win32.RegistryKey) As RegistryKey
            If Key Is Nothing Then Return Nothing
            Return New RegistryKey(Key)
        End Function

        Public Function OpenSubKey(ByVal Name As String, ByVal Writable As Boolean) As RegistryKey
            Return Wrap(Key.OpenSubKey(Name, Writable))
        End Function

        Public Function CreateSubKey(ByVal Name As String) As RegistryKey
            Return Wrap(Key.CreateSubKey(Name))
        End Function

        Public Function GetValue(ByVal Name As String) As Object
            Return Key.GetValue(Name)
        End Function

        Public Sub SetValue(ByVal Name As String, ByVal Value As Object)
            Key.SetValue(Name, Value)
        End Sub

        Public Sub DeleteValue(ByVal Name As String)
            Key.DeleteValue(Name)
        End Sub

        Public Sub Close()
            Key.Close()
        End Sub
    End Class
End Namespace

Namespace OpenNETCF.Diagnostics
    Public NotInheritable Class Process
        ''' <summary>
        ''' Opens the file with this machine's shell; "\dir\a.doc" on the device is "/dir/a.doc"
        ''' here.
        ''' </summary>
        Public Shared Function Start(ByVal FileName As String) As System.Diagnostics.Process
            Return System.Diagnostics.Process.Start(FileName.Replace("\", "/"))
        End Function
    End Class
End Namespace
