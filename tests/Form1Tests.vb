''' <summary>
''' Drives Form1 as the program does. test.sh runs these one at a time under Xvfb, with Mono's
''' registry in a scratch folder. Each test runs in a new folder of its own, which is also TEMP, so
''' the log that an earlier Form1 left open is not shared.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Every Office version key the tests write lies under this key, and the constructor deletes
    ''' the whole tree, so each test starts with no install root set.
    ''' </summary>
    Const OfficeKey = "Software\Microsoft\office"
    ''' <summary>
    ''' TrimEnd then appending "/" leaves exactly one trailing slash, whether or not BaseDirectory
    ''' ended with one.
    ''' </summary>
    Private ReadOnly stubFolder As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/"
    Private ReadOnly form As Form1

    Public Sub New()
        ' A new GUID folder per test, made the current directory, so relative files such as
        ' outlook.log, RPCHTTP.log and the profile folders land only in this test's folder.
        Environment.CurrentDirectory = IO.Directory.CreateDirectory(IO.Path.Combine(stubFolder, "run", Guid.NewGuid().ToString())).FullName
        Environment.SetEnvironmentVariable("TEMP", Environment.CurrentDirectory)
        ' Passing False means no exception when the key is already absent, as on the first run.
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(OfficeKey, False)
        form = New Form1()
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    Private Function Find(ByVal name As String) As Control
        ' Searches nested controls too; indexing (0) throws if no control has that name.
        Return form.Controls.Find(name, True)(0)
    End Function

    Private Function Pages() As String()
        Return CType(Find("tabSetup"), TabControl).TabPages.Cast(Of TabPage).Select(Function(p) p.Text).ToArray()
    End Function

    Private Sub SetInstallRoot(ByVal version As String, ByVal path As String)
        ' CreateSubKey opens the key if it exists, so a later call for the same version overwrites
        ' Path.
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(OfficeKey & "\" & version & "\Outlook\InstallRoot").SetValue("Path", path)
    End Sub

    ''' <summary>Fills in the page and presses Start Setup, closing any message box it shows.</summary>
    Private Sub StartSetup(Optional ByVal online As Boolean = False)
        Find("txtProfile").Text = "Work"
        Find("txtEmail").Text = "user@example.com"
        CType(Find(If(online, "rbOnline", "rbCache")), RadioButton).Checked = True
        ' The click below blocks while the form shows a modal message box; this timer still ticks
        ' inside that modal loop every 200 ms and closes every open form except the test's own, so
        ' the click can return.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot form).ToList().ForEach(Sub(f) f.Close())
        closer.Start()
        CType(Find("btnSetupNext"), Button).PerformClick()
        ' Disposing stops the timer once the click has returned.
        closer.Dispose()
    End Sub

    <Fact>
    Sub OpensOnSetupInformationOnly()
        Assert.Equal({"Setup Information"}, Pages())
    End Sub

    <Fact>
    Sub CancelShowsFinishPageAndFinishExits()
        CType(Find("btnSetupCancel"), Button).PerformClick()
        Assert.Equal({"Setup Finished"}, Pages())
        Assert.Equal("Setup cancelled by user.", Find("lblCongrateMsg").Text)
        CType(Find("btnFinish"), Button).PerformClick()
        Assert.True(form.IsDisposed)
    End Sub

    <Theory>
    <InlineData(False, "CachedExchangeMode=0x00000002")>
    <InlineData(True, "CachedExchangeMode=0x00000001")>
    Sub StartSetupWritesProfileAndStartsMailClient(ByVal online As Boolean, ByVal mode As String)
        SetInstallRoot("11.0", stubFolder)
        StartSetup(online)
        Assert.Equal({"Setup Finished"}, Pages())
        Assert.StartsWith("Congratulations.", Find("lblCongrateMsg").Text)
        ' Single throws unless exactly one folder matching the pattern was created in this test's
        ' folder.
        Dim prf = IO.File.ReadAllLines(IO.Directory.GetDirectories(".", "C:*A4R*").Single() & "\mail.prf")
        Assert.Contains("ProfileName=Work", prf)
        Assert.Contains("MailboxName=user@example.com", prf)
        Assert.Contains("AccountName=user@example.com", prf)
        Assert.Contains(mode, prf)
        Assert.Contains("/importprf", IO.File.ReadAllText("outlook.log"))
    End Sub

    <Fact>
    Sub StartSetupWritesTheSetupLog()
        SetInstallRoot("11.0", stubFolder)
        StartSetup()
        Dim log = IO.File.ReadAllText("RPCHTTP.log")
        Assert.Contains("--- Logging Started ---", log)
        Assert.Contains("Operating System Version:", log)
        Assert.Contains("PRF File Generated", log)
    End Sub

    <Fact>
    Sub StartSetupStopsWhileTheMailClientRuns()
        SetInstallRoot("11.0", stubFolder)
        ' A copy of sleep named outlook, running for 60 seconds, stands in for a running mail
        ' client; Finally kills it even when StartSetup throws.
        IO.File.Copy("/bin/sleep", "outlook")
        Dim running = Process.Start(IO.Path.GetFullPath("outlook"), "60")
        Try
            StartSetup()
        Finally
            running.Kill()
        End Try
        Assert.Equal({"Setup Finished"}, Pages())
        Assert.Equal("Outlook is running on the system. Please close outlook and try again.", Find("lblCongrateMsg").Text)
        ' No profile folder exists, so setup stopped before writing one.
        Assert.Empty(IO.Directory.GetDirectories(".", "C:*A4R*"))
    End Sub

    <Fact>
    Sub StartSetupFailsWithoutAMailClient()
        ' No install root is set here, since the constructor deleted the Office key.
        StartSetup()
        Assert.Equal({"Setup Finished"}, Pages())
        Assert.Equal("Configuration Failed. Please install outlook and try again.", Find("lblCongrateMsg").Text)
        Assert.False(IO.File.Exists("outlook.log"))
    End Sub

    <Fact>
    Sub GetInstallPathFallsBackFrom11To12To14()
        ' Keys are added in the order 14.0, 12.0, 11.0; each assert expects the one just added, so
        ' 11.0 wins over 12.0, and 12.0 over 14.0.
        SetInstallRoot("14.0", "/fourteen/")
        Assert.Equal("/fourteen/", form.GetInstallPath())
        SetInstallRoot("12.0", "/twelve/")
        Assert.Equal("/twelve/", form.GetInstallPath())
        SetInstallRoot("11.0", "/eleven/")
        Assert.Equal("/eleven/", form.GetInstallPath())
    End Sub
End Class
