' Runs the final install step of a multi-form setup. On load it locks the window, closes the
' earlier setup forms and starts Timer1, which counts ticks on its Tag and then dispatches on
' Me.Tag to a per-user or an all-users install. Both install paths share copyfiles, which builds
' the folder tree, writes version files through createversioninfos and copies the running
' executable; each path then registers that executable to run at logon and records the chosen
' scope. The simmerdown timer then waits a few ticks before handing over to setupz4, and every
' step is logged to curinstprogress.
Imports System.IO
Imports Microsoft.VisualBasic

Public Class setupz3
    Public instdir As String = "c:\cgui"
    ''' <summary>
    ''' Fixed path of the installed executable, which is written to the Run key; it is a separate
    ''' literal, not built from instdir, so the two must be changed together.
    ''' </summary>
    Dim instfl As String = "c:\cgui\coregui.exe"

    Private Sub setupz3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        curinstprogress.AppendText(System.Environment.NewLine & "[CGUI] [SetupZ3] " & "Please wait while preparing to install...")
        curinstprogress.AppendText(System.Environment.NewLine & "[CGUI] [SetupZ3] " & "Updating sizing information...")
        ' Pinning both limits to the current size stops the user from resizing the window.
        MaximumSize = Size
        MinimumSize = Size
        curinstprogress.AppendText(System.Environment.NewLine & "[CGUI] [SetupZ3] " & "Complete.")
        curinstprogress.AppendText(System.Environment.NewLine & "[CGUI] [SetupZ3] " & "Update Setupz3...")
        Text = "Install Core-GUI"
        curinstprogress.AppendText(System.Environment.NewLine & "[CGUI] [SetupZ3] " & "1 of 3")
        MinimizeBox = False
        curinstprogress.AppendText(System.Environment.NewLine & "[CGUI] [SetupZ3] " & "2 of 3")
        MaximizeBox = False
        curinstprogress.AppendText(System.Environment.NewLine & "[CGUI] [SetupZ3] " & "3 of 3")
        curinstprogress.AppendText(System.Environment.NewLine & "[CGUI] [SetupZ3] " & "Closing other setup windows to stop issues....")
        ' Closes the earlier setup forms so that only this one remains open while installing.
        Setupz2.Close()
        Setupz1.Close()
        curinstprogress.AppendText(System.Environment.NewLine & "[CGUI] [SetupZ3] " & "Update accessibility options...")
        ControlBox = False
        curinstprogress.AppendText(System.Environment.NewLine & "[CGUI] [SetupZ3] " & "Waiting for T1 installer.")
        ' The install itself starts only from Timer1_Tick, once the count in Timer1.Tag reaches 4.
        Timer1.Start()

    End Sub

    ''' <summary>
    ''' Per-user install: the Run entry goes under HKEY_CURRENT_USER, so the program starts at logon
    ''' only for this account.
    ''' </summary>
    Sub instJustMe()
        Try
            curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[JM] Copying installation files...")
            copyfiles()
            curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[JM] Updating registry entries...")
            curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[JM] Please wait...")
            ' Passing True opens the key for writing; the value name is the product name and its
            ' data is the installed executable path.
            Using run = My.Computer.Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
                run.SetValue(Application.ProductName, instfl)
            End Using
            ' Adds whatever is left to reach Maximum, so the bar ends full however much the timer
            ' ticks and copyfiles added; for example, Value 62 of 100 adds 38.
            ProgressBar1.Increment(ProgressBar1.Maximum - ProgressBar1.Value)
            curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[JM] Updating IST.")
            ' The inst folder exists by now because copyfiles ran createversioninfos; the file
            ' records the scope as JM and is overwritten if it already exists.
            My.Computer.FileSystem.WriteAllText(instdir & "\inst\ist.cgui", "JM", False)
            simmerdown.Start()
        Catch ex4 As Exception
            MsgBox("Installation failed at IE:4.", MsgBoxStyle.Critical, "Install Core-GUI")
            Setupz1.Show()
            Close()
        End Try
    End Sub

    ''' <summary>
    ''' All-users variant of instJustMe, with the same steps; the Run entry goes under
    ''' HKEY_LOCAL_MACHINE and the scope is recorded as LM. Writing there usually needs
    ''' administrator rights, and a refused write ends in the catch below.
    ''' </summary>
    Sub instEveryone()
        Try
            curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[LM] Copying installation files...")
            copyfiles()
            curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[LM] Updating Registry Entries...")
            curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[LM] Please wait...")
            Using run = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
                run.SetValue(Application.ProductName, instfl)
            End Using
            ProgressBar1.Increment(ProgressBar1.Maximum - ProgressBar1.Value)
            curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[LM] Updating IST...")
            My.Computer.FileSystem.WriteAllText(instdir & "\inst\ist.cgui", "LM", False)
            curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[LM] SD...")
            simmerdown.Start()
        Catch ex4 As Exception
            MsgBox("Installation failed at IE:4.", MsgBoxStyle.Critical, "Install Core-GUI")
            Setupz1.Show()
            Close()
        End Try
    End Sub

    ''' <summary>
    ''' Creates the inst folder and overwrites four files. id.cgui holds today's date and the time
    ''' of day on two lines, and vr.cgui and pn.cgui hold Form1's appver and appname. CGSYSPROC.gui
    ''' sits in instdir itself and holds the CGSYSPROC resource text.
    ''' </summary>
    Public Sub createversioninfos()
        curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[CVI] Creating version informations...")
        My.Computer.FileSystem.CreateDirectory(instdir & "\inst")
        curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[CVI] 1 of 4")
        My.Computer.FileSystem.WriteAllText(instdir & "\inst\id.cgui", Date.Today & Environment.NewLine & TimeOfDay, False)
        curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[CVI] 2 of 4")
        My.Computer.FileSystem.WriteAllText(instdir & "\inst\vr.cgui", Form1.appver, False)
        curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[CVI] 3 of 4")
        My.Computer.FileSystem.WriteAllText(instdir & "\inst\pn.cgui", Form1.appname, False)
        curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[CVI] 4 of 4 ")
        My.Computer.FileSystem.WriteAllText(instdir & "\CGSYSPROC.gui", My.Resources.CGSYSPROC, False)
    End Sub

    ''' <summary>
    ''' Lays out the install tree and places the executable, adding 10 to the progress bar at three
    ''' points, 30 in all; exceptions from createversioninfos or from the copy reach the caller.
    ''' </summary>
    Sub copyfiles()

        curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[CVI] Copying files now...")
        ' For an existing tree, the version files are rewritten first and errors while creating
        ' the event folders are ignored. For a new tree, the root is created before anything is
        ' written into it, and any error is rethrown.
        If My.Computer.FileSystem.DirectoryExists(instdir) = True Then
            createversioninfos()
            Try
                My.Computer.FileSystem.CreateDirectory(instdir & "\events")
                My.Computer.FileSystem.CreateDirectory(instdir & "\events\info")
                My.Computer.FileSystem.CreateDirectory(instdir & "\events\warn")
                My.Computer.FileSystem.CreateDirectory(instdir & "\events\error")
            Catch dex As Exception

            End Try
        Else
            Try
                My.Computer.FileSystem.CreateDirectory(instdir)
                My.Computer.FileSystem.CreateDirectory(instdir & "\events")
                My.Computer.FileSystem.CreateDirectory(instdir & "\events\info")
                My.Computer.FileSystem.CreateDirectory(instdir & "\events\warn")
                My.Computer.FileSystem.CreateDirectory(instdir & "\events\error")
                createversioninfos()
            Catch dex As Exception
                Throw
            End Try
        End If
        curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[CVI] 50% complete...")
        ProgressBar1.Increment(10)
        ' An old executable is removed first; a failed delete is ignored, since CopyFile below is
        ' called with overwrite set to True.
        If My.Computer.FileSystem.FileExists(instfl) = True Then
            Try

                My.Computer.FileSystem.DeleteFile(instfl)
            Catch delerr As Exception

            End Try
        Else

        End If
        curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[CVI] 80% complete.")
        ProgressBar1.Increment(10)
        Try
            ' The running setup executable itself becomes the installed program. A failed copy is
            ' passed on, and the caller reports the install as failed.
            My.Computer.FileSystem.CopyFile(Application.ExecutablePath, instfl, True)
        Catch syserr As Exception
            Throw
        End Try
        curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[CVI] 100% complete.")
        curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[CVI] Waiting for session host to perform the next action.")
        ProgressBar1.Increment(10)
    End Sub

    ''' <summary>
    ''' Ticks count up in Timer1.Tag, and each tick adds 8 to the bar. The tick that finds 4 stops
    ''' the timer and runs the install chosen by Me.Tag, which must hold everyone or justme by then.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ProgressBar1.Increment(8)
        If Timer1.Tag = 4 Then
            Timer1.Stop()
            curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[T1] Verifying installation type...")
            If Me.Tag = "everyone" Then
                curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[T1] Waiting for LM...")
                instEveryone()
            ElseIf Me.Tag = "justme" Then
                curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[T1] Waiting for JM...")
                instJustMe()
            Else
                curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[T1] I don't recognise that installation type. Catch Exception.")
                MsgBox("Invalid installation type. Installation cannot continue.", MsgBoxStyle.Critical, "Install Core-GUI")
            End If
        Else
            Timer1.Tag = (Timer1.Tag + 1)
        End If
        ' Logged on every tick, including the one that has just run the install.
        curinstprogress.AppendText(Environment.NewLine & "[CGUI] [SetupZ3] " & "[T1] Still preparing...")
    End Sub

    ''' <summary>
    ''' Counts ticks in its own Tag in the same way as Timer1; the tick that finds 4 opens setupz4
    ''' and closes this form.
    ''' </summary>
    Private Sub simmerdown_Tick(sender As Object, e As EventArgs) Handles simmerdown.Tick
        If simmerdown.Tag = 4 Then
            simmerdown.Stop()
            setupz4.Show()
            Close()
        Else
            simmerdown.Tag = (simmerdown.Tag + 1)
        End If
    End Sub
End Class
