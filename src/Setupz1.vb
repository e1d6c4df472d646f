Public Class Setupz1
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Setupz1 stays open behind the next screen; setupz3 closes both when the install starts.
        Setupz2.Show()
    End Sub
End Class
