''' <summary>
''' Tests the query window reached through Connected, which points Login at a new SQLite
''' Velvatix.mdb holding two products and clicks Connect. Button2 runs TextBox1's SQL into
''' DataGridView1, Button1 appends it to query.dat, and Button3 lists saved queries in LoadQuery.
''' Button4 opens the AboutBox, and btnExport writes the grid to CSV. Errors and confirmations
''' surface as message boxes that the UI module reads into Messages.
''' </summary>
Public Class QueryMainTests

    <Fact>
    Public Sub RunQueryShowsTheRowsOrTheError()
        RunOnUi(Sub()
                    Dim query = Connected()
                    ' Only BOLT (100) passes the filter; NUT (50) does not.
                    query.TextBox1.Text = "SELECT * FROM PRODUCT WHERE INSTKQTY > 60"
                    query.Button2.PerformClick()
                    Dim rows = DirectCast(query.DataGridView1.DataSource, DataTable)
                    Assert.Equal("PRODUCT", rows.TableName)
                    ' The line feed stored in the part name comes back unchanged in the grid.
                    Assert.Equal("BOLT" & vbLf & "M6", rows.Rows.Cast(Of DataRow).Single()("Part"))
                    Assert.Empty(Messages)

                    query.TextBox1.Text = "SELECT * FROM NOSUCH"
                    query.Button2.PerformClick()
                    ' A bad query gives a message box rather than an exception.
                    Assert.Contains("no such table", Messages.Single())
                End Sub)
    End Sub

    <Fact>
    Public Sub SaveAppendsTheQueryToQueryDat()
        RunOnUi(Sub()
                    Dim query = Connected()
                    ' Connecting leaves query.dat present but empty.
                    Assert.Equal(0, New FileInfo(QueryDat).Length)
                    query.TextBox1.Text = "SELECT * FROM KIT"
                    query.Button1.PerformClick()
                    query.TextBox1.Text = "SELECT * FROM INFO"
                    query.Button1.PerformClick()
                    query.TextBox1.Text = ""
                    ' An empty query saves nothing and shows no message.
                    query.Button1.PerformClick()
                    Assert.Equal({"Query Saved...", "Query Saved..."}, Messages)
                    Assert.Equal({"SELECT * FROM KIT", "SELECT * FROM INFO"}, File.ReadAllLines(QueryDat))
                End Sub)
    End Sub

    <Fact>
    Public Sub LoadListsTheSavedQueriesAndADoubleClickTakesOne()
        RunOnUi(Sub()
                    Dim query = Connected()
                    ' The queries are saved in lower case, yet the list shows them upper case.
                    File.WriteAllLines(QueryDat, {"select * from kit", "select * from info"})
                    Dim listed As String() = Nothing
                    OnDialog = Sub(dialog)
                                   Dim list = DirectCast(dialog, DrasaVan.LoadQuery).ListBox1
                                   listed = list.Items.Cast(Of String).ToArray()
                                   list.SelectedIndex = 1
                                   ' A double-click has no PerformClick, so the protected
                                   ' OnMouseDoubleClick is raised on the second item.
                                   Raise(list, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 5, 20, 0))
                               End Sub
                    query.Button3.PerformClick()
                    Assert.Equal({"SELECT * FROM KIT", "SELECT * FROM INFO"}, listed)
                    Assert.Equal("SELECT * FROM INFO", query.TextBox1.Text)
                    Assert.False(DrasaVan.My.MyProject.Forms.LoadQuery.Visible)
                End Sub)
    End Sub

    <Fact>
    Public Sub AboutOpensTheAboutBoxAndEscapeClosesIt()
        RunOnUi(Sub()
                    Dim query = Connected()
                    Dim shown As Form = Nothing
                    OnDialog = Sub(dialog)
                                   shown = dialog
                                   ' Escape goes through the dialog's OnKeyDown as a key press
                                   ' would.
                                   Raise(dialog, "OnKeyDown", New KeyEventArgs(Keys.Escape))
                               End Sub
                    query.Button4.PerformClick()
                    Assert.IsType(Of DrasaVan.AboutBox)(shown)
                    Assert.False(shown.Visible)
                End Sub)
    End Sub

    <Fact>
    Public Sub ExportWritesTheRowsAsCsvOrSaysWhyNot()
        Dim csv = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        RunOnUi(Sub()
                    Dim query = Connected()
                    ' The file sits in a folder that does not exist, so the export reports the
                    ' failure and must put the cursor back.
                    query.txtExportFile.Text = Path.Combine(csv, "no folder.csv")
                    query.btnExport.PerformClick()
                    Assert.Contains("Could not find", Messages.Single())
                    Assert.Equal(Cursors.Default, query.Cursor)

                    query.txtExportFile.Text = csv
                    ' With no query run yet, the export shows a second message and sets the status
                    ' to "...".
                    query.btnExport.PerformClick()
                    Assert.Equal(2, Messages.Count)
                    Assert.Equal("...", query.lblStatus.Text)

                    query.TextBox1.Text = "SELECT PART, INSTKQTY FROM PRODUCT"
                    query.Button2.PerformClick()
                    query.btnExport.PerformClick()
                    Assert.Equal("Completed...", query.lblStatus.Text)
                    ' The header takes the schema's column case, not the query's. The line feed in
                    ' "BOLT\nM6" and the comma in "NUT, M6" both become a single space, so each
                    ' row keeps two fields.
                    Assert.Equal({"Part,InStkQty", "BOLT M6,100", "NUT M6,50"}, File.ReadAllLines(csv))
                End Sub)
    End Sub
End Class
