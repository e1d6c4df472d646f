Public Class Setupz2
    ' setupz3 reads its Tag to choose the install type.
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        setupz3.Tag = "justme"
        setupz3.Show()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        setupz3.Tag = "everyone"
        setupz3.Show()
    End Sub
End Class
