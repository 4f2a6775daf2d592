''' <summary>
''' Offers a list of entries; double-clicking one copies the selected item, as a string, into
''' QueryMain's TextBox1 and then closes this form.
''' </summary>
Public Class LoadQuery

    Private Sub ListBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDoubleClick
        QueryMain.TextBox1.Text = CStr(ListBox1.SelectedItem)
        Me.Close()
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged


    End Sub
End Class
