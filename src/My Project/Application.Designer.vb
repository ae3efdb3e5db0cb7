Namespace My
    Partial Friend Class MyApplication
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = New Global.ValvoDex.DalderixClient()
        End Sub
    End Class
End Namespace
