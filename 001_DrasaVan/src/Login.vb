' The form lets the user choose a database folder, checks that it contains the expected .mdb file,
' saves the folder to Info.dat beside the executable, and stores it in Share.DbLocation before
' opening QueryMain. On load, it runs the setup-file check and the single-instance check, fills
' the folder box from Info.dat, and starts a one-second timer. If the user does nothing, the timer
' counts down and calls LoadProgram on its sixth tick. Clicking Connect calls LoadProgram at once,
' and Edit Location cancels the countdown.
Imports System.IO
Imports PeachDBServer
Public Class Login
    Dim FilePath As String
    Dim FileStore As String
    ''' <summary>
    ''' Counts timer ticks since the form loaded and is never reset, so the countdown runs only once
    ''' per form instance.
    ''' </summary>
    Dim cnt As Integer

    Private Sub btnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnect.Click
        LoadProgram()
    End Sub

    Sub LoadProgram() 'Load Next Form
        lblLoading.Visible = True
        Application.DoEvents()
        ' Stopping the timer first keeps a later tick from calling LoadProgram a second time,
        ' whether this call came from the button or from the countdown.
        Timer1.Enabled = False
        Try

            ' The text box holds a folder, and the fixed file name is appended here, so a path
            ' picked in the folder browser can be used as it is.
            If System.IO.File.Exists(txtMDBLocation.Text + "\Velvatix.mdb") = True Then
                ' FileMode.Create truncates any earlier Info.dat, so the file holds only the
                ' latest confirmed folder, which Login_Load reads back on the next start.
                Dim fs As New FileStream(Application.StartupPath + "\Info.dat", FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
                Dim sw As New StreamWriter(fs)
                sw.WriteLine(txtMDBLocation.Text)
                sw.Close()
                Share.DbLocation = txtMDBLocation.Text
                QueryMain.Show()
                Me.Close()
            Else
                MsgBox("Peach Database not found in (" + txtMDBLocation.Text + "\Velvatix.mdb)...", MsgBoxStyle.Exclamation)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
        lblLoading.Visible = False
        Application.DoEvents()

    End Sub

    Private Sub DetectApp()
        Dim CurrentProcess As String = Process.GetCurrentProcess.MainModule.ModuleName
        Dim ProcessName As String
        ProcessName = System.IO.Path.GetFileNameWithoutExtension(CurrentProcess)
        ' The running process counts itself, so a length above one means another copy with the
        ' same name is already running.
        If Process.GetProcessesByName(ProcessName).Length > 1 Then
            MsgBox("This Program is Already Running. Click on it in the Windows Taskbar to restore it to view...", MsgBoxStyle.Information)
            Application.Exit()
        End If
    End Sub

    Private Sub Login_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CheckForNetSetupVelvatixFile()
        DetectApp()

        Me.Text = Me.Text + " - VELVATIX Query"
        Timer1.Enabled = True
        Timer1.Interval = 1000
        lblTimer.Visible = True

        lblAuto.Visible = True
        btnConnect.Focus()
        Application.DoEvents()

        Try
            ' Only the first line is read, which is the folder that LoadProgram wrote.
            If File.Exists(Application.StartupPath + "\Info.dat") = True Then
                Dim fs As New FileStream(Application.StartupPath + "\Info.dat", FileMode.Open)
                ' Create a new StreamReader, tell it which FileStream to read from 
                Dim sr As New StreamReader(fs)
                ' Use the ReadLine method of the StreamReader object 
                txtMDBLocation.Text = sr.ReadLine()
                sr.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btnEditLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditLocation.Click
        txtMDBLocation.Enabled = True
        ' Editing the location stops the automatic load for good, because nothing re-enables the
        ' timer, so the user must click Connect.
        Timer1.Enabled = False
        lblTimer.Visible = False
        Dim result As DialogResult = FolderBrowserDialog1.ShowDialog
        If result = System.Windows.Forms.DialogResult.OK Then
            txtMDBLocation.Text = FolderBrowserDialog1.SelectedPath
        End If

    End Sub

    Public Sub CheckForNetSetupVelvatixFile()
        Try
            Dim UpdateFile As String
            UpdateFile = Environment.GetFolderPath(System.Environment.SpecialFolder.ProgramFiles) + "\velvatix\netsetup.velvatix"
            ' Dir returns an empty string for a missing file, so the splash dialog appears when
            ' the file is absent or when its first line is not a date.
            If Dir(UpdateFile) > "" Then
                Dim fs As New FileStream(Dir() + UpdateFile, FileMode.Open)
                Dim sr As New StreamReader(fs)
                Dim lineText As String
                lineText = sr.ReadLine()
                sr.Close()
                If IsDate(lineText) = True Then
                Else
                    SplashScreen2.ShowDialog()
                End If
            Else
                SplashScreen2.ShowDialog()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' With the 1000 ms interval, tick 1 shows "5 Secs" and tick 6, about six seconds after
        ' load, starts the load.
        cnt = cnt + 1
        If cnt = 1 Then
            lblTimer.Text = "5 Secs....."
        ElseIf cnt = 2 Then
            lblTimer.Text = "4 Secs...."
        ElseIf cnt = 3 Then
            lblTimer.Text = "3 Secs..."
        ElseIf cnt = 4 Then
            lblTimer.Text = "2 Secs.."
        ElseIf cnt = 5 Then
            lblTimer.Text = "1 Sec"
        ElseIf cnt = 6 Then
            Timer1.Enabled = False
            lblTimer.Text = "Loading..."
            LoadProgram()
        End If
        Application.DoEvents()
    End Sub
End Class
