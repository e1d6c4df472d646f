''' <summary>
''' The program's main form. The setup screens read only its name and version, which setupz3
''' writes into the install record.
''' </summary>
Public Class Form1
    Inherits System.Windows.Forms.Form

    Public appname As String = "Core-GUI"
    Public appver As String = "1.0"
End Class
