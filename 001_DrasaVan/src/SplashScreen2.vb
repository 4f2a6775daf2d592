Public NotInheritable Class SplashScreen2

    ''' <summary>
    ''' Login shows the splash with ShowDialog and waits, so it closes itself after three seconds.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        Me.Close()
    End Sub

End Class
