''' <summary>
''' The main screen: start, saved values, save and exit, register, about, language, trial and expiry.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub StartFillsTheBoxesFromTheSavedSettingsAndShowsTheTrialDays()
        Directory.CreateDirectory("Temp")
        File.WriteAllText("Temp/DalderixFTPClentScreenset.txt", "127.0.0.1^2121^me^secret^" & vbCrLf)
        Dim F As DalderixClient = NewClient(3)
        Assert.Equal({"127.0.0.1", "2121", "me", "secret"}, {F.TextBox1.Text, F.TextBox2.Text, F.TextBox3.Text, F.TextBox4.Text})
        Assert.Equal("Trial(12 Day)", F.Text)
        Assert.Equal(1, NoReg)
        Assert.True({"Temp", "Data", "Server", "Tracking"}.All(Function(Folder) Directory.Exists(Folder)))
        Assert.Matches("^[0-9A-F]{8}$", F.TextBox5.Text)
        F.Close()
    End Sub

    <Fact>
    Public Sub ExpiredTrialTitlesExpiredAndRefusesTheTransfers()
        Dim F As DalderixClient = NewClient(16)
        Assert.Equal("expired", F.Text)
        Assert.Equal(2, NoReg)
        Click(F.MenuItem113)
        Assert.Equal({"The program is expired"}, Messages)
        Click(F.MenuItem11)
        Assert.Equal({"The program is expired"}, Messages)
        F.Close()
    End Sub

    <Fact>
    Public Sub SavedValuesListNewestFirstAndSubmitPutsThePickIntoTheBox()
        Dim F As DalderixClient = NewClient()
        Dim Saved As String = "Temp/ClientUserIDData.txt"
        File.WriteAllText(Saved, ",admin,anonymous," & vbCrLf)
        F.AddSavedValue(Saved, "new")
        F.AddSavedValue(Saved, "anonymous")
        F.AddSavedValue(Saved, "anonymous")
        Assert.Equal(",anonymous,new,admin,", File.ReadAllLines(Saved)(0))
        F.Button2.PerformClick()
        Assert.Equal({"anonymous", "new", "admin"}, F.ListView1.Items.Cast(Of ListViewItem).Select(Function(Item) Item.Text))
        Assert.Equal("User ID3", F.ListView1.Columns(0).Text)
        F.ListView1.Items(2).Focused = True
        F.ListView1.Items(2).Selected = True
        F.MenuItem28.PerformClick()
        Assert.Equal("admin", F.TextBox3.Text)
        Assert.True(F.TextBox3.Visible)
        File.WriteAllText("Temp/ClientPasswordData.txt", ",")
        F.Button3.PerformClick()
        Assert.False(File.Exists("Temp/ClientPasswordData.txt"))
        Assert.Equal({"Password0", "0"}, {F.ListView1.Columns(0).Text, F.ListView1.Items.Count.ToString})
        F.MenuItem10.PerformClick()
        F.Close()
    End Sub

    <Fact>
    Public Sub DoneSavesLanguageAndFieldsForTheNextStart()
        ' Done ends with Application.Exit, so the form runs in a message loop of its own thread.
        Dim Saving As New Threading.Thread(
            Sub()
                StartTrial(0)
                Dim F As New DalderixClient()
                AddHandler F.Shown, Sub()
                                        F.MenuItem56.PerformClick()
                                        F.TextBox1.Text = "127.0.0.2"
                                        F.TextBox4.Text = "pw"
                                        F.MenuItem1.PerformClick()
                                    End Sub
                Application.Run(New ApplicationContext(F))
            End Sub)
        Saving.Start()
        Saving.Join()
        Dim G As DalderixClient = NewClient()
        Assert.Equal({"127.0.0.2", "pw"}, {G.TextBox1.Text, G.TextBox4.Text})
        Assert.True(G.MenuItem56.Checked)
        Assert.Equal("Terminé", G.MenuItem1.Text)
        G.MenuItem55.PerformClick()
        File.WriteAllText("Temp/DalderixFTPClentSetLang.txt", "(E)")
        G.Close()
    End Sub

    <Fact>
    Public Sub RegisterShowsTheDeviceIdAndAnswersEveryWrongKey()
        Dim F As DalderixClient = NewClient()
        Dim Key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\DalderixFTP\subkey", True)
        F.MenuItem21.PerformClick()
        Assert.True(F.PanelP1.Visible)
        Assert.Equal(8, F.TextBox5.Text.Length)
        For Each Entry As String() In {({"12a4567890", "Only numeric character"}), ({"123", "Only 10 digits"}), ({"1234567890", "Registration key incorrect"})}
            F.TextBox15.Text = Entry(0)
            Click(F.MenuItem9)
            Assert.Equal({Entry(1)}, Messages)
            Assert.Equal(1, NoReg)
            Assert.Equal("", Key.GetValue("key"))
        Next
        Key.SetValue("key", "1111111111")
        Dim G As New DalderixClient()
        G.Show()
        G.TextBox15.Text = "1111111111"
        Click(G.MenuItem9)
        Assert.Equal({"The registration key was used"}, Messages)
        F.MenuItem7.PerformClick()
        Assert.True(F.Panel1.Visible)
        F.Close()
        G.Close()
    End Sub

    <Fact>
    Public Sub AboutAndTranslationPanelsShowAndGoBack()
        Dim F As DalderixClient = NewClient()
        F.MenuItem15.PerformClick()
        Assert.True(F.PanelP2.Visible)
        F.MenuItem16.PerformClick()
        Assert.True(F.Panel1.Visible)
        F.MenuItem17.PerformClick()
        Assert.Equal("File: DalderixFTPTranslate.txt", F.Label19.Text)
        Assert.Equal("Folder: .\Data", F.Label11.Text)
        F.MenuItem16.PerformClick()
        Assert.False(F.Panel3.Visible)
        F.Close()
    End Sub

    <Fact>
    Public Sub LanguageMenusRelabelTheScreenAndMoveTheCheck()
        Dim F As DalderixClient = NewClient()
        Dim Expected As New Dictionary(Of MenuItem, String()) From {
            {F.MenuItem55, {"Done", "Spanish"}}, {F.MenuItem56, {"Terminé", "espagnol"}}, {F.MenuItem57, {"Fertig", "Spanisch"}},
            {F.MenuItem58, {"Fine", "Spagnolo"}}, {F.MenuItem59, {"Listo", "español"}}, {F.MenuItem60, {"Concluído", "Espanhol"}},
            {F.MenuItem61, {"完了", "スペイン語"}}, {F.MenuItem62, {"完成", "西班牙文"}}, {F.MenuItem63, {"完成", "西班牙文"}}}
        For Each Language As KeyValuePair(Of MenuItem, String()) In Expected
            Language.Key.PerformClick()
            Assert.Equal(Language.Value, {F.MenuItem1.Text, F.MenuItem59.Text})
            Assert.Equal({Language.Key}, Expected.Keys.Where(Function(Item) Item.Checked))
        Next
        Assert.Equal("Password", Translate("Password", "(E)"))
        Assert.Equal("No such text", Translate("No such text", "(F)"))
        Assert.Equal("Done", Translate("Done", "(X)"))
        F.MenuItem55.PerformClick()
        F.Close()
    End Sub
End Class
