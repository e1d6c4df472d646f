''' <summary>
''' The installer's jobs, run as a user would: the program's own Main runs on a thread of
''' its own, and the test clicks its buttons, waits for its timers and closes its message boxes.
''' Each test works in a temporary folder (c:\cgui lands under it) and puts back the Run keys it
''' changed.
''' </summary>
Public Class JobTests
    Implements IDisposable

    Const RunPath = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
    Const Inst = "c:/cgui"
    ' Mono's Windows Forms serve one thread in a process, so every test runs the program on this one.
    Shared ReadOnly runs As New Concurrent.BlockingCollection(Of Action)
    Shared ReadOnly ui As Thread = StartUi()
    ReadOnly home As String = Environment.CurrentDirectory
    ReadOnly work As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ' The name the program gives its Run value, Application.ProductName when it runs on its own.
    ReadOnly product As String = GetType(Form1).Assembly.GetCustomAttribute(Of AssemblyProductAttribute)().Product
    ReadOnly restores As New List(Of Action)
    ReadOnly ended As New ManualResetEventSlim

    Private Shared Function StartUi() As Thread
        Dim thread As New Thread(Sub()
                                     For Each run In runs.GetConsumingEnumerable()
                                         run()
                                     Next
                                 End Sub) With {.IsBackground = True}
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        Return thread
    End Function

    Public Sub New()
        Directory.CreateDirectory(work)
        Environment.CurrentDirectory = work
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form In OpenForms()
            form.BeginInvoke(New MethodInvoker(AddressOf form.Close))
        Next
        ended.Wait(10000)
        Environment.CurrentDirectory = home
        Directory.Delete(work, True)
        restores.ForEach(Sub(restore) restore())
    End Sub

    ''' <summary>Starts the program through its Main, as Mono does.</summary>
    Private Sub Start()
        runs.Add(Sub()
                     Try
                         GetType(setupz3).Assembly.EntryPoint.Invoke(Nothing, {New String() {}})
                     Finally
                         ended.Set()
                     End Try
                 End Sub)
    End Sub

    ''' <summary>Makes the Run key of a hive present (empty) or absent for this test, and puts it
    ''' back as it was afterwards, removing the keys the test made.</summary>
    Private Sub RunKey(hive As RegistryKey, present As Boolean)
        Dim made = RunPath
        Do While made.Contains("\") AndAlso hive.OpenSubKey(made.Remove(made.LastIndexOf("\"))) Is Nothing
            made = made.Remove(made.LastIndexOf("\"))
        Loop
        Dim key = hive.OpenSubKey(RunPath)
        Dim values = key?.GetValueNames().ToDictionary(Function(name) name, Function(name) key.GetValue(name))
        hive.DeleteSubKeyTree(RunPath, False)
        If present Then hive.CreateSubKey(RunPath)
        restores.Add(Sub()
                         hive.DeleteSubKeyTree(made, False)
                         If values Is Nothing Then Return
                         Using again = hive.CreateSubKey(RunPath)
                             For Each value In values
                                 again.SetValue(value.Key, value.Value)
                             Next
                         End Using
                     End Sub)
    End Sub

    Private Shared Function OpenForms() As List(Of Form)
        Do
            Try
                Return Application.OpenForms.Cast(Of Form)().ToList()
            Catch changed As InvalidOperationException
                ' The program's thread opened or closed a window meanwhile.
            End Try
        Loop
    End Function

    Private Shared Function IsOpen(name As String) As Boolean
        Return OpenForms().Any(Function(form) form.Name = name)
    End Function

    Private Shared Sub WaitUntil(done As Func(Of Boolean), what As String)
        Dim deadline = Date.Now.AddSeconds(30)
        Do Until done()
            If Date.Now > deadline Then Throw New TimeoutException(what)
            Thread.Sleep(50)
        Loop
    End Sub

    Private Shared Function Window(match As Func(Of Form, Boolean), what As String) As Form
        Dim found As Form = Nothing
        WaitUntil(Function()
                      found = OpenForms().FirstOrDefault(Function(form) form.Visible AndAlso match(form))
                      Return found IsNot Nothing
                  End Function, what)
        Return found
    End Function

    Private Shared Function Shown(name As String) As Form
        Return Window(Function(form) form.Name = name, name)
    End Function

    ''' <summary>Clicks a button on the program's thread, without waiting for what it does.</summary>
    Private Shared Sub Click(form As Form, text As String)
        Dim button = form.Controls.OfType(Of Button)().Single(Function(b) b.Text = text)
        form.BeginInvoke(New MethodInvoker(AddressOf button.PerformClick))
    End Sub

    ''' <summary>Waits for a message box, closes it and gives back its title and its text.</summary>
    Private Shared Function Message() As String
        Dim box = Window(Function(form) form.Modal, "a message box")
        Dim texts = From field In box.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                    Where field.FieldType Is GetType(String) Select text = CStr(field.GetValue(box)) Where text <> ""
        Dim shown = box.Text & ": " & String.Join(" ", texts)
        box.BeginInvoke(New MethodInvoker(AddressOf box.Close))
        WaitUntil(Function() Not OpenForms().Contains(box), "the message box closed")
        Return shown
    End Function

    ''' <summary>Starts the program and goes through Setupz1 and Setupz2 to setupz3.</summary>
    Private Function Choose(type As String) As Form
        Start()
        Click(Shown("Setupz1"), "Next")
        Click(Shown("Setupz2"), type)
        Return Shown("setupz3")
    End Function

    Private Function Install(type As String) As Form
        Dim z3 = Choose(type)
        Shown("setupz4")
        WaitUntil(Function() Not IsOpen("setupz3"), "setupz3 closed")
        Return z3
    End Function

    <Fact>
    Public Sub StartOpensSetupz1ThenSetupz2()
        Start()
        Click(Shown("Setupz1"), "Next")
        Shown("Setupz2")
    End Sub

    <Fact>
    Public Sub JustMeInstallsForTheCurrentUser()
        RunKey(Registry.CurrentUser, True)
        Dim z3 = Choose("Just me")
        Assert.Equal("justme", z3.Tag)
        WaitUntil(Function() Not IsOpen("Setupz1") AndAlso Not IsOpen("Setupz2"), "Setupz1 and Setupz2 closed")
        Dim bar = CType(z3.Controls("ProgressBar1"), ProgressBar)
        ' Four ticks of Timer1 bring the bar to 32; the install waits for the fifth.
        WaitUntil(Function() bar.Value >= 32, "four ticks")
        Assert.False(Directory.Exists(Inst))
        Shown("setupz4")
        WaitUntil(Function() Not IsOpen("setupz3"), "setupz3 closed")
        Assert.Equal(100, bar.Value)
        For Each folder In {"info", "warn", "error"}
            Assert.True(Directory.Exists(Inst & "/events/" & folder), folder)
        Next
        Dim installed = File.ReadAllLines(Inst & "/inst/id.cgui")
        Assert.InRange(Date.Now - Date.Parse(installed(0) & " " & installed(1)), TimeSpan.Zero, TimeSpan.FromMinutes(1))
        Using main As New Form1
            Assert.Equal(main.appver, File.ReadAllText(Inst & "/inst/vr.cgui"))
            Assert.Equal(main.appname, File.ReadAllText(Inst & "/inst/pn.cgui"))
        End Using
        Dim resources As New Resources.ResourceManager("CoreGUIia.Resources", GetType(Form1).Assembly)
        Assert.Equal(resources.GetString("CGSYSPROC"), File.ReadAllText(Inst & "/CGSYSPROC.gui"))
        Assert.Equal(File.ReadAllBytes(Application.ExecutablePath), File.ReadAllBytes(Inst & "/coregui.exe"))
        Assert.Equal("c:\cgui\coregui.exe", Registry.CurrentUser.OpenSubKey(RunPath).GetValue(product))
        Assert.Equal("JM", File.ReadAllText(Inst & "/inst/ist.cgui"))
    End Sub

    <Fact>
    Public Sub EveryoneInstallsForAllUsers()
        RunKey(Registry.LocalMachine, True)
        Assert.Equal("everyone", Install("Everyone").Tag)
        Assert.Equal("c:\cgui\coregui.exe", Registry.LocalMachine.OpenSubKey(RunPath).GetValue(product))
        Assert.Equal("LM", File.ReadAllText(Inst & "/inst/ist.cgui"))
    End Sub

    <Fact>
    Public Sub MissingRunKeyFailsBackToSetupz1()
        RunKey(Registry.CurrentUser, False)
        Choose("Just me")
        Assert.Equal("Install Core-GUI: Installation failed at IE:4.", Message())
        Shown("Setupz1")
        WaitUntil(Function() Not IsOpen("setupz3"), "setupz3 closed")
        Assert.False(File.Exists(Inst & "/inst/ist.cgui"))
    End Sub

    <Theory>
    <InlineData("inst/vr.cgui")>
    <InlineData("coregui.exe")>
    Public Sub UnwritableInstallFileFailsBackToSetupz1(name As String)
        RunKey(Registry.CurrentUser, True)
        ' A folder in the file's place: the record can't be written anew, the program can't be replaced.
        Directory.CreateDirectory(Inst & "/" & name)
        Choose("Just me")
        Assert.Equal("Install Core-GUI: Installation failed at IE:4.", Message())
        Shown("Setupz1")
        Assert.Null(Registry.CurrentUser.OpenSubKey(RunPath).GetValue(product))
    End Sub

    <Fact>
    Public Sub UnknownInstallTypeInstallsNothing()
        ' Changed before Timer1's fifth tick reads it.
        Choose("Just me").Tag = "someone"
        Assert.Equal("Install Core-GUI: Invalid installation type. Installation cannot continue.", Message())
        Assert.False(Directory.Exists(Inst))
        Assert.True(IsOpen("setupz3"))
    End Sub

    <Fact>
    Public Sub DoneCompletesAndEndsTheProgram()
        RunKey(Registry.CurrentUser, True)
        Install("Just me")
        Click(Shown("setupz4"), "Done")
        Assert.Equal("Install Core-GUI: Install Complete! Make sure to restart to verify the installation went smoothly.", Message())
        Assert.True(ended.Wait(10000))
        Assert.Empty(OpenForms())
    End Sub

    <Fact>
    Public Sub InstallAgainKeepsFoldersAndReplacesFiles()
        RunKey(Registry.CurrentUser, True)
        Directory.CreateDirectory(Inst & "/events/info")
        Directory.CreateDirectory(Inst & "/inst")
        File.WriteAllText(Inst & "/events/info/old.log", "kept")
        File.WriteAllText(Inst & "/inst/vr.cgui", "0.1")
        File.WriteAllText(Inst & "/coregui.exe", "old")
        Install("Just me")
        Assert.Equal("kept", File.ReadAllText(Inst & "/events/info/old.log"))
        Assert.True(Directory.Exists(Inst & "/events/error"))
        Using main As New Form1
            Assert.Equal(main.appver, File.ReadAllText(Inst & "/inst/vr.cgui"))
        End Using
        Assert.Equal(File.ReadAllBytes(Application.ExecutablePath), File.ReadAllBytes(Inst & "/coregui.exe"))
    End Sub
End Class
