''' <summary>
''' Checks what Login does on start: whether the splash appears, how a second running copy is turned
''' away, and how the saved folder is filled in. It also checks the folder chooser, the countdown
''' that connects to the saved database on its own, and Connect against a folder without a database.
''' Each test drives the default Login instance through RunOnUi. Message box texts are read back
''' from Messages.
''' </summary>
Public Class LoginTests

    <Fact>
    Public Sub TheSplashShowsUnlessNetsetupStartsWithADate()
        Dim folder = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\velvatix"
        Dim splashes = 0
        ' RunOnUi resets OnDialog to Nothing, so nothing answers the splash: it closes itself
        ' through its own timer while StartLogin waits.
        Dim start = Sub() RunOnUi(Sub()
                                      AddHandler DrasaVan.My.MyProject.Forms.SplashScreen2.Shown, Sub() splashes += 1
                                      Assert.True(StartLogin().Visible)
                                  End Sub)
        File.Delete(folder & "\netsetup.velvatix")
        start()
        ' Both runs add a handler to the splash's Shown, so a count still at one after the second
        ' run proves the dated netsetup file kept the splash from showing.
        Assert.Equal(1, splashes)
        ' WriteAllText needs the folder to exist.
        Directory.CreateDirectory(folder)
        Try
            ' The file's first line is today's date as year-month-day.
            File.WriteAllText(folder & "\netsetup.velvatix", Date.Today.ToString("yyyy-MM-dd") & vbCrLf)
            start()
            Assert.Equal(1, splashes)
        Finally
            File.Delete(folder & "\netsetup.velvatix")
        End Try
    End Sub

    <Fact>
    Public Sub ASecondCopyIsToldItIsRunningAndExits()
        ' A process of this one's name stands for the copy that is already running.
        Dim copy = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), Process.GetCurrentProcess.ProcessName)
        Directory.CreateDirectory(Path.GetDirectoryName(copy))
        File.Copy("/bin/sleep", copy)
        ' This copy of sleep runs under this process's name for thirty seconds, long enough for
        ' Login to find it.
        Using running = Process.Start(copy, "30")
            Try
                RunOnUi(Sub()
                            Dim login = StartLogin()
                            ' Exactly one message box appears, and Login stays hidden.
                            Assert.Equal({"This Program is Already Running. Click on it in the Windows Taskbar to restore it to view..."}, Messages)
                            Assert.False(login.Visible)
                        End Sub)
            Finally
                running.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TheSavedLocationIsFilledIn()
        ' StartLogin writes the folder to Info.dat before showing Login.
        RunOnUi(Sub() Assert.Equal("/data/peach", StartLogin("/data/peach").txtMDBLocation.Text))
    End Sub

    <Fact>
    Public Sub ChoosingALocationFillsItAndStopsTheCountdown()
        Dim folder = Path.GetTempPath()
        RunOnUi(Sub()
                    Dim login = StartLogin()
                    login.FolderBrowserDialog1.SelectedPath = folder
                    ' The folder dialog is modal, so CloseDialogs hands it here on a timer tick
                    ' and OK keeps the preset SelectedPath.
                    OnDialog = Sub(dialog) dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                    login.btnEditLocation.PerformClick()
                    Assert.Equal(folder, login.txtMDBLocation.Text)
                    Assert.False(login.Timer1.Enabled)
                End Sub)
    End Sub

    <Fact>
    Public Sub TheCountdownConnectsToTheSavedDatabase()
        Dim folder = Database()
        RunOnUi(Sub()
                    Dim login = StartLogin(folder)
                    Dim query = DrasaVan.My.MyProject.Forms.QueryMain
                    ' Nothing is clicked, so only the countdown can open QueryMain. Pump waits up
                    ' to ten seconds for it.
                    Assert.True(Pump(Function() query.Visible))
                    Assert.True(login.IsDisposed)
                    Assert.Equal(folder, DrasaVan.Share.DbLocation)
                    ' The connected folder is saved back as Info.dat's only line.
                    Assert.Equal(folder, File.ReadAllLines(InfoDat).Single())
                End Sub)
    End Sub

    <Fact>
    Public Sub ConnectingWhereThereIsNoDatabaseSaysSo()
        ' The random folder is never created.
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        RunOnUi(Sub()
                    Dim login = StartLogin()
                    login.txtMDBLocation.Text = folder
                    login.btnConnect.PerformClick()
                    Assert.Equal({"Peach Database not found in (" & folder & "\Velvatix.mdb)..."}, Messages)
                    Assert.True(login.Visible)
                    ' A failed connect saves nothing to Info.dat.
                    Assert.False(File.Exists(InfoDat))
                End Sub)
    End Sub
End Class
