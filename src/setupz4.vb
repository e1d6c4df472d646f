' Shows the final setup window at a fixed size without minimize or maximize buttons; Button1 hides
' it, announces that the install is complete and closes it.
Imports Microsoft.VisualBasic

Public Class setupz4
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Hide()
        MsgBox("Install Complete! Make sure to restart to verify the installation went smoothly.", MsgBoxStyle.Information, "Install Core-GUI")
        Close()
    End Sub

    Private Sub setupz4_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MaximumSize = Size
        MinimumSize = Size
        Text = "Install Core-GUI"
        MinimizeBox = False
        MaximizeBox = False
    End Sub
End Class
