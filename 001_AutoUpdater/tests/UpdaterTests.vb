' Behind the licence check: the interface language, the update, the Office dialog, Cancel during
' the download and the service client, through the program's own windows and client, started as
' Main starts them, against the licence server's stand-in.
Public Class UpdaterTests
    Implements IDisposable
    ''' <summary>
    ''' A fresh GUID per instance, so each test gets its own folder, which Dispose deletes.
    ''' </summary>
    Private ReadOnly temp As String = Path.Combine(Path.GetTempPath(), "autoupdater-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly served As String = Path.Combine(temp, "served")
    Private ReadOnly server As LicenceServer.LicenceServer
    Private ReadOnly baseUrl As String
    ''' <summary>
    ''' The path the updater saves to. The name depends on whether the OS is 64-bit, so the served
    ''' file must use the same name.
    ''' </summary>
    Private ReadOnly downloaded As String = Path.Combine(temp, If(Environment.Is64BitOperatingSystem, "data2010_x64.msi", "data2010.msi"))
    Private excel As Process

    Public Sub New()
        Directory.CreateDirectory(served)
        ' Points TEMP here so the program's download lands at the path downloaded expects.
        Environment.SetEnvironmentVariable("TEMP", temp)
        ' Asks for a free loopback port first; the server binds it on the next line.
        Dim port As Integer = UiDriver.FreePort()
        server = New LicenceServer.LicenceServer(port, served)
        server.Start()
        baseUrl = "http://127.0.0.1:" & port & "/"
        ' Redirects the service client's URL setting to the local server, so both the download and
        ' the SOAP calls stay on this machine.
        Global.AutoUpdater.My.MySettings.Default("dalbenor_RegAuth2_AddinRegAuthV2") = baseUrl & "addinregauthV2.asmx"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' An Excel process may still be running when a test cancels, so it is killed before the
        ' folder is removed.
        If excel IsNot Nothing AndAlso Not excel.HasExited Then excel.Kill()
        server.Stop()
        Directory.Delete(temp, True)
    End Sub

    ' An installer that leaves a mark beside itself when it is started.
    Private Function ServeInstaller(size As Integer) As Byte()
        ' An upper bound of size - 1 gives exactly size bytes.
        Dim bytes(size - 1) As Byte
        ' A fixed seed makes the content repeatable.
        Call New Random(7).NextBytes(bytes)
        Dim script As Byte() = Text.Encoding.ASCII.GetBytes("#!/bin/sh" & vbLf & "touch ""$0.started""" & vbLf & "exit 0" & vbLf)
        script.CopyTo(bytes, 0)
        File.WriteAllBytes(Path.Combine(served, Path.GetFileName(downloaded)), bytes)
        ' Started before the download, so the watcher is already waiting when the file appears.
        UiDriver.MarkExecutableWhenCreated(downloaded)
        Return bytes
    End Function

    Private Function StartedInstaller() As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(5)
        ' Polls every 20 ms for up to 5 seconds, then reports whether the mark exists.
        Do Until File.Exists(downloaded & ".started") OrElse DateTime.Now > until
            Thread.Sleep(20)
        Loop
        Return File.Exists(downloaded & ".started")
    End Function

    Private Sub StartExcel()
        excel = UiDriver.StartOffice(temp, "EXCEL")
        Assert.NotEmpty(Process.GetProcessesByName("EXCEL"))
    End Sub

    ' Runs the window as Main does with a download address; returns what it showed when it closed.
    Private Function RunUpdater(driver As UiDriver, Optional form As Form = Nothing) As Dictionary(Of String, Object)
        Dim shown As New Dictionary(Of String, Object)
        If form Is Nothing Then form = New AutoUpdater.frmAutoUpdater(baseUrl & "data2010.msi", "")
        ' FormClosing fires while the controls still exist, so their final state is captured here.
        AddHandler form.FormClosing,
            Sub()
                shown("progress") = UiDriver.Find(Of ProgressBar)(form, "progressBar1").Value
                shown("bytes") = UiDriver.Find(Of Label)(form, "Label1").Text
                shown("version") = UiDriver.Find(Of Label)(form, "lblNewVersion").Visible
            End Sub
        ' Disposing the driver after Application.Run returns stops its timer.
        Using driver
            Application.Run(form)
        End Using
        Return shown
    End Function

    <Theory>
    <InlineData("ENU", "Hide", "PRIDETO Efficiency Expert Update")>
    <InlineData("CHT", "隱藏", "PRIDETO 效率專家自動更新")>
    <InlineData("CHS", "隐藏", "PRIDETO 效率专家自动更新")>
    <InlineData("XYZ", "隐藏", "PRIDETO 效率专家自动更新")>
    Public Sub WindowSpeaksTheLanguageChosenInTheRegistry(code As String, hide As String, title As String)
        Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin", "LanguageUI", code)
        ' Calls Main's private GetCurrentCulture by reflection, so the test sees the same LCID the
        ' program would use. The XYZ case shows an unknown code gives the same text as CHS.
        Dim lcid As Integer = CInt(GetType(AutoUpdater.frmAutoUpdater).Assembly.GetType("AutoUpdater.Main").
            GetMethod("GetCurrentCulture", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing))
        Dim before As CultureInfo = Thread.CurrentThread.CurrentUICulture
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(lcid)
        Try
            Dim form As New AutoUpdater.frmAutoUpdater(baseUrl & "data2010.msi", "")
            Assert.Equal(hide, UiDriver.Find(Of Button)(form, "btnHideMe").Text)
            Assert.Equal(title, form.Text)
            RunUpdater(New UiDriver(), form)
        Finally
            ' Restores the thread's UI culture so later tests on this thread are unaffected.
            Thread.CurrentThread.CurrentUICulture = before
        End Try
    End Sub

    <Fact>
    Public Sub UpdateDownloadsTheInstallerIntoTempAndStartsIt()
        ' 2000000 bytes / 1024 = 1953.125 KB, which the label shows as 1953.1KB on both sides.
        Dim bytes As Byte() = ServeInstaller(2000000)
        Dim shown = RunUpdater(New UiDriver())
        Assert.False(CBool(shown("version")))
        Assert.Equal(100, shown("progress"))
        Assert.Equal("已复制 1953.1KB，共1953.1KB", shown("bytes"))
        Assert.Equal(bytes, File.ReadAllBytes(downloaded))
        Assert.True(StartedInstaller())
    End Sub

    <Fact>
    Public Sub OfficeRunningRetryAsksAgainAndAbortEndsIt()
        ServeInstaller(100000)
        StartExcel()
        ' Retry shows the dialog again while Excel still runs, and Abort ends it. That is why two
        ' frmDialog entries are expected.
        Dim driver As New UiDriver("btnRetry", "btnAbort")
        RunUpdater(driver)
        Assert.Equal({"frmDialog", "frmDialog"}, driver.Seen)
        Assert.True(excel.WaitForExit(5000))
        Assert.True(StartedInstaller())
    End Sub

    <Fact>
    Public Sub OfficeRunningCancelStartsNothing()
        ServeInstaller(100000)
        StartExcel()
        Dim driver As New UiDriver("btnCancel")
        RunUpdater(driver)
        Assert.Equal({"frmDialog"}, driver.Seen)
        Assert.False(excel.HasExited)
        Assert.False(StartedInstaller())
    End Sub

    <Fact>
    Public Sub FailedDownloadIsReportedAndAsksNothingOfOffice()
        ' Nothing is served, so the download fails. The only window expected is one message box.
        StartExcel()
        Dim driver As New UiDriver()
        RunUpdater(driver)
        Assert.Empty(driver.Seen)
        Assert.Equal(1, driver.MessagesShown)
        Assert.False(excel.HasExited)
    End Sub

    <Fact>
    Public Sub CancelDuringDownloadClosesAndStartsNothing()
        ' A 64000000-byte download is still in progress when the first label update clicks Cancel.
        ServeInstaller(64000000)
        Dim form As New AutoUpdater.frmAutoUpdater(baseUrl & "data2010.msi", "")
        ' The first byte-count update clicks Cancel from inside the download's own progress
        ' reporting.
        AddHandler UiDriver.Find(Of Label)(form, "Label1").TextChanged, Sub() UiDriver.Find(Of Button)(form, "btnCancel").PerformClick()
        Dim shown = RunUpdater(New UiDriver(), form)
        Assert.True(CInt(shown("progress")) < 100)
        Assert.False(StartedInstaller())
    End Sub

    <Fact>
    Public Sub ServiceClientReachesTheServiceAndHandsBackItsFault()
        ' The client's async pattern uses the current SynchronizationContext. A plain one posts
        ' completion to the thread pool, so it can run while this thread waits.
        SynchronizationContext.SetSynchronizationContext(New SynchronizationContext())
        Dim service As New AutoUpdater.RegAuthV2.AddinRegAuthV2
        ' The synchronous call rethrows the server's fault as a SoapException.
        Dim fault = Assert.Throws(Of Web.Services.Protocols.SoapException)(Sub() service.GetUpdateState("pc", 1, "000000"))
        Assert.Contains("GetUpdateState refused", fault.Message)

        Dim done As New ManualResetEvent(False)
        Dim completed As AutoUpdater.RegAuthV2.RegAuthCompletedEventArgs = Nothing
        AddHandler service.RegAuthCompleted, Sub(sender, e)
                                                 completed = e
                                                 done.Set()
                                             End Sub
        service.RegAuthAsync("name", "key", "machine", "")
        ' Gives the async call up to 10 seconds before the test fails.
        Assert.True(done.WaitOne(10000))
        Assert.IsType(Of Web.Services.Protocols.SoapException)(completed.Error)
        Assert.Contains("RegAuth refused", completed.Error.Message)
    End Sub
End Class
