Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports Mono.Data.Sqlite

' The forms share Info.dat, query.dat and the display, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test's steps on a thread of its own, the UI thread that the forms' default instances
''' belong to, as in the program. Meanwhile a timer reads and closes each message box, and hands
''' any other dialog to the test's OnDialog.
''' </summary>
Module UI
    Public Messages As List(Of String)
    Public OnDialog As Action(Of Form)
    Public ReadOnly InfoDat As String = Path.Combine(Application.StartupPath, "Info.dat")
    Public ReadOnly QueryDat As String = Path.Combine(Application.StartupPath, "query.dat")

    Public Sub RunOnUi(steps As Action)
        Messages = New List(Of String)
        OnDialog = Nothing
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim ui As New Thread(Sub()
                                 Dim closer As New Windows.Forms.Timer With {.Interval = 200, .Enabled = True}
                                 AddHandler closer.Tick, AddressOf CloseDialogs
                                 Try
                                     steps()
                                 Catch ex As Exception
                                     failure = ExceptionDispatchInfo.Capture(ex)
                                 End Try
                                 closer.Dispose()
                                 For Each f In Application.OpenForms.Cast(Of Form).ToArray()
                                     f.Dispose()
                                 Next
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        ui.Join()
        File.Delete(InfoDat)
        File.Delete(QueryDat)
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    Private Sub CloseDialogs(sender As Object, e As EventArgs)
        For Each f In Application.OpenForms.Cast(Of Form).ToArray()
            If f.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.Close()
            ElseIf f.Modal AndAlso OnDialog IsNot Nothing Then
                OnDialog(f)
            End If
        Next
    End Sub

    ''' <summary>Raises a control's event as the user's input would, through its protected On method.</summary>
    Public Sub Raise(target As Control, method As String, args As EventArgs)
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {args})
    End Sub

    ''' <summary>Lets the UI thread run until done holds, for ten seconds at most.</summary>
    Public Function Pump(done As Func(Of Boolean)) As Boolean
        Dim deadline = Date.Now.AddSeconds(10)
        While Not done() AndAlso Date.Now < deadline
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return done()
    End Function

    ''' <summary>A new folder holding a Velvatix.mdb made from the schema, with two products.</summary>
    Public Function Database() As String
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Using connection As New SqliteConnection("Data Source=" & Path.Combine(folder, "Velvatix.mdb"))
            connection.Open()
            Call New SqliteCommand(File.ReadAllText("Velvatix.sql") &
                "INSERT INTO Product (Part, InStkQty) VALUES ('BOLT' || char(10) || 'M6', 100), ('NUT, M6', 50);", connection).ExecuteNonQuery()
        End Using
        Return folder
    End Function

    ''' <summary>Starts as the program does, with the folder saved in Info.dat if one is given.</summary>
    Public Function StartLogin(Optional savedFolder As String = Nothing) As DrasaVan.Login
        File.Delete(QueryDat)
        File.Delete(InfoDat)
        If savedFolder IsNot Nothing Then File.WriteAllText(InfoDat, savedFolder & vbCrLf)
        Dim login = DrasaVan.My.MyProject.Forms.Login
        login.Show()
        Return login
    End Function

    ''' <summary>Connects to a new database with Connect, and answers the query window it opens.</summary>
    Public Function Connected() As DrasaVan.QueryMain
        Dim login = StartLogin()
        login.txtMDBLocation.Text = Database()
        login.btnConnect.PerformClick()
        Return DrasaVan.My.MyProject.Forms.QueryMain
    End Function
End Module
