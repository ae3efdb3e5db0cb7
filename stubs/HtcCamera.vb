' Stand-in for the device's camera (HtcCamera), which this machine lacks: it records nothing. It
' takes as long as the recording would, then writes a blank placeholder clip where it is told:
' silence of the length asked, as a 16-bit 8 kHz mono WAV file.
Public Class HtcCamera
    Private Const Rate As Integer = 8000

    Public Sub Record(ByVal FileName As String, ByVal Seconds As Integer)
        System.Threading.Thread.Sleep(Seconds * 1000)
        Dim DataBytes As Integer = Seconds * Rate * 2
        Using Writer As New System.IO.BinaryWriter(System.IO.File.Create(FileName))
            Writer.Write(System.Text.Encoding.ASCII.GetBytes("RIFF"))
            Writer.Write(36 + DataBytes)
            Writer.Write(System.Text.Encoding.ASCII.GetBytes("WAVEfmt "))
            Writer.Write(16)
            Writer.Write(CShort(1))
            Writer.Write(CShort(1))
            Writer.Write(Rate)
            Writer.Write(Rate * 2)
            Writer.Write(CShort(2))
            Writer.Write(CShort(16))
            Writer.Write(System.Text.Encoding.ASCII.GetBytes("data"))
            Writer.Write(DataBytes)
            Writer.Write(New Byte(DataBytes - 1) {})
        End Using
    End Sub
End Class
