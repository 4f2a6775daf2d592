' Runs SQL typed into the form against an Access database and shows the first result table in the
' grid. Queries can be saved to and listed from a query.dat file beside the executable, and the
' current result can be exported to a comma-separated file. The form load creates an empty
' query.dat if it is missing, so the save handler finds a file to read. Results are kept in the
' form-level DataSet, so Export works only after a successful run. The Share module holds global
' settings, including the database folder, and a Jet OLE DB helper that fills a DataSet.
Imports System.IO

Public Class QueryMain

    Dim pdb As New PeachDBServer.PeachDB
    Dim ds As DataSet
    Private Sub QueryMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Load or create Save file
        Dim FileLoc As String = Application.StartupPath & "\query.dat"

        'If file already exists
        If File.Exists(FileLoc) = True Then
            Exit Sub
        End If

        ' Closing the new stream right away leaves an empty file and releases the handle, so later
        ' readers can open it.
        Dim FSCreate As New FileStream(FileLoc, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
        FSCreate.Close()
    End Sub

    Private Sub RUN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            Cursor = Cursors.WaitCursor
            Dim Sql As String = Trim(TextBox1.Text)

            'Get data from table
            Dim TBL As String = ""
            'Break up sql statement
            Dim Splt As String() = Sql.Split(" ")
            Dim I As Integer
            ' The table name is the word right after the first "from" in any case. For "SELECT *
            ' FROM Orders WHERE Id = 1", TBL is "Orders". A trailing "from" with nothing after it
            ' makes GetValue throw, and the Catch below reports that.
            For I = 0 To Splt.Length - 1
                If LCase(Splt.GetValue(I)) = "from" Then
                    TBL = Splt.GetValue(I + 1)
                    Exit For
                End If
            Next I

            ds = pdb.GetDS(Sql, Share.DbLocation & "\velvatix.mdb", TBL)
            ' Only the first table of the returned DataSet is shown.
            DataGridView1.DataSource = ds.Tables(0)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        Cursor = Cursors.Default
    End Sub

    Private Sub SAVE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' A Nothing comparison treats Nothing as an empty string, so only non-empty query text
            ' is saved.
            If TextBox1.Text > Nothing Then
                'Load or create Save file
                Dim FileLoc As String = Application.StartupPath & "\query.dat"

                LoadQuery.ListBox1.Items.Clear()

                'If file already exists
                If File.Exists(FileLoc) = True Then
                    ' The whole file is read into the dialog's list before the new query is
                    ' appended, so the list and the file hold the same lines in order.
                    Dim SR As New StreamReader(FileLoc)
                    'Loop through file till end
                    While SR.Peek >= 0
                        LoadQuery.ListBox1.Items.Add(SR.ReadLine())
                    End While
                    SR.Close()

                    LoadQuery.ListBox1.Items.Add(Trim(TextBox1.Text))
                    ' FileMode.Create truncates the file, and every list line, old and new, is
                    ' written back. A query that is already saved is appended again.
                    Dim FS As New FileStream(Application.StartupPath & "\query.dat", FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
                    Dim SW As New StreamWriter(FS)
                    Dim II As Integer
                    For II = 0 To LoadQuery.ListBox1.Items.Count - 1
                        SW.WriteLine(LoadQuery.ListBox1.Items.Item(II))
                    Next II
                    SW.Close()

                    ' When query.dat is missing, nothing is written and no message is shown.
                    MsgBox("Query Saved...", MsgBoxStyle.Information)
                End If

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub Load_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Try
            'Load or create Save file
            Dim FileLoc As String = Application.StartupPath & "\query.dat"

            'If file already exists
            If File.Exists(FileLoc) = True Then
                Dim SR As New StreamReader(FileLoc)
                LoadQuery.ListBox1.Items.Clear()
                'Loop through file till end
                While SR.Peek >= 0
                    ' Saved queries are listed in upper case, while the file keeps their original
                    ' case.
                    LoadQuery.ListBox1.Items.Add(UCase(SR.ReadLine()))
                End While
                SR.Close()
            End If

            LoadQuery.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        AboutBox.ShowDialog()
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Cursor = Cursors.WaitCursor
        Dim StrSW As StreamWriter = Nothing

        Try
            ' FileMode.Create overwrites an existing export file. If no query has run yet, ds is
            ' Nothing and the next line throws into the Catch.
            Dim StrFS As New FileStream(txtExportFile.Text, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
            StrSW = New StreamWriter(StrFS)
            If ds.Tables(0).Rows.Count > 0 Then
                Dim I As Integer = 0, II As Integer = 0
                Dim CsvLine As String = "", Cell As String = ""

                'Loop through first row to get headers
                For I = 0 To ds.Tables(0).Columns.Count - 1
                    CsvLine &= ds.Tables(0).Columns(I).ColumnName & ","
                Next I
                'Delete last comma
                CsvLine = Mid(CsvLine, 1, CsvLine.Length() - 1)

                'Write to file
                StrSW.WriteLine(CsvLine)

                'Write data to file
                For I = 0 To ds.Tables(0).Rows.Count - 1
                    'Update status
                    If I Mod 10 = 0 Then
                        lblStatus.Text = I & " of " & ds.Tables(0).Rows.Count
                        Application.DoEvents()
                    End If

                    'Loop through columns
                    CsvLine = ""
                    Dim Row As DataRow
                    For II = 0 To ds.Tables(0).Columns.Count - 1
                        Row = ds.Tables(0).Rows.Item(I)
                        ' Concatenating with an empty string turns DBNull fields into empty text.
                        Cell = Trim(Row(II) & "")

                        'Check for commas
                        Cell = Cell.Replace(",", "")
                        Cell = Cell.Replace(vbLf, " ")
                        Cell = Cell.Replace(vbCr, " ")
                        'Add to comma separated list
                        CsvLine &= Cell & ","
                    Next II
                    'Delete last comma
                    CsvLine = Mid(CsvLine, 1, CsvLine.Length() - 1)

                    'Write to file
                    StrSW.WriteLine(CsvLine)
                Next I
                lblStatus.Text = "Completed..."
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try


        ' Closing the writer also closes the FileStream under it. There is none when the path
        ' could not be opened.
        If StrSW IsNot Nothing Then StrSW.Close()
        Cursor = Cursors.Default
    End Sub
End Class

Module Share
    'Database stuff
    Public DbLocation As String
    Public DatabaseMdb As String
    Public IP As String
    Public URL As String
    Public File_Location As String

    ''' <summary>
    ''' The connection string names the Jet 4.0 provider and the given .mdb path. The DataSet is
    ''' filled under the table name tbl and returned untyped as Object.
    ''' </summary>
    Public Function GetPA(ByVal sql As String, ByVal db As String, ByVal tbl As String)
        Dim StrConnect As String = "Provider = Microsoft.JET.OLEDB.4.0;data source = " & db
        Dim DBConnect As OleDb.OleDbConnection
        DBConnect = New OleDb.OleDbConnection(StrConnect)

        Dim dr As New DataSet
        Dim DA As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(sql, DBConnect)
        ' Fill opens the closed connection for the query and closes it again afterwards.
        DA.Fill(dr, tbl)

        Return dr

    End Function
End Module
