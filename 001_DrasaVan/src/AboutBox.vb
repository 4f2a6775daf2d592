''' <summary>
''' Closes the about box as soon as the user presses the Escape key.
''' </summary>
Public NotInheritable Class AboutBox

    Private Sub AboutBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

End Class
