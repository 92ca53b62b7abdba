<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The custom action's install, settings, commit and uninstall steps through its installer class,
' as the setup host runs it, with Office's keys, folders and running programs made as Office
' would have them.
Public Class InstallerTests
    Implements IDisposable
    Private Const Addin As String = "HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin"
    Private Const Office16 As String = "HKEY_CURRENT_USER\Software\Microsoft\Office\16.0"
    Private Const Office14Options As String = "HKEY_CURRENT_USER\Software\Microsoft\Office\14.0\Excel\Options"
    Private ReadOnly temp As String = Path.Combine(Path.GetTempPath(), "installer-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly officeUI As String
    Private ReadOnly running As New List(Of Process)

    Public Sub New()
        ' xUnit builds a new instance for each test, so this constructor resets the registry and
        ' folders before every test, and Dispose undoes them after it. On Unix the local
        ' application data folder is read from XDG_DATA_HOME, so officeUI lies under temp, and
        ' creating it also creates temp, which Dispose deletes.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", temp)
        officeUI = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Microsoft", "OFFICE")
        Directory.CreateDirectory(officeUI)
        ' Passing False lets a key that is already missing be skipped instead of throwing, so the
        ' first run on a clean registry works too.
        Registry.CurrentUser.DeleteSubKeyTree("Software\PRIDETO", False)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Microsoft\Office", False)
        Registry.ClassesRoot.DeleteSubKeyTree("Excel.Application", False)
        ' Names version 16 as current, to match the 16.0 keys written below.
        Registry.SetValue("HKEY_CLASSES_ROOT\Excel.Application\CurVer", "", "Excel.Application.16")
        Registry.SetValue(Office16 & "\Excel\Options", "Options", 0)
        Registry.SetValue(Office16 & "\Excel\Options", "Font", "Calibri,11")
        ' VB gives the upper bound, so this is 400 bytes. Only index &H13E (318) starts at 1, and
        ' WordSettingsByte reads that byte to tell whether setup changed it to 0.
        Dim settings(399) As Byte
        settings(&H13E) = 1
        Registry.SetValue(Office16 & "\Word\Data", "Settings", settings)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p As Process In running
            ' A test can end with a started program still alive, for example after Cancel, so it
            ' is killed here rather than left for the next test.
            If Not p.HasExited Then p.Kill()
        Next
        Directory.Delete(temp, True)
    End Sub

    Private Function StartOffice(name As String) As Process
        Dim p As Process = UiDriver.StartOffice(temp, name)
        running.Add(p)
        Return p
    End Function

    ''' <summary>
    ''' Each argument becomes a Context parameter, so "/u" gives u=true and "/arg1=X" gives arg1=X;
    ''' with no arguments the parameters are empty.
    ''' </summary>
    Private Shared Function NewSetup(ParamArray args As String()) As Global.CustomInstaller.CustomInstaller
        Return New Global.CustomInstaller.CustomInstaller() With {.Context = New InstallContext(Nothing, args)}
    End Function

    Private Shared Sub Run(driver As UiDriver, setupStep As Action)
        ' The driver is disposed when the step returns and also when it throws, so an assertion
        ' inside the step still releases it.
        Using driver
            setupStep()
        End Using
    End Sub

    Private Shared Function WordSettingsByte() As Byte
        ' The value must still be a byte array. If it was removed, GetValue returns Nothing and
        ' indexing it throws.
        Return CType(Registry.GetValue(Office16 & "\Word\Data", "Settings", Nothing), Byte())(&H13E)
    End Function

    <Fact>
    Public Sub BeforeInstallRetryAsksAgainAndAbortEndsOffice()
        Dim excel As Process = StartOffice("EXCEL")
        ' Buttons are pressed in order, one per form shown. Retry brings the same dialog back,
        ' Abort lets setup end Excel and go on to the settings form, and Cancel closes that form,
        ' which gives the three names asserted below.
        Dim driver As New UiDriver("btnRetry", "btnAbort", "btnCancel")
        Run(driver, Sub() NewSetup().Install(New Hashtable))
        Assert.Equal({"frmDialog", "frmDialog", "frmSetting"}, driver.Seen)
        Assert.True(excel.WaitForExit(5000))
    End Sub

    <Fact>
    Public Sub BeforeInstallCancelStopsSetup()
        Dim word As Process = StartOffice("WINWORD")
        Dim driver As New UiDriver("btnCancel")
        ' Cancel on the first dialog must make Install throw, so the settings form is never shown
        ' and Word is left running.
        Run(driver, Sub() Assert.Throws(Of InstallException)(Sub() NewSetup().Install(New Hashtable)))
        Assert.Equal({"frmDialog"}, driver.Seen)
        Assert.False(word.HasExited)
    End Sub

    <Fact>
    Public Sub UninstallWithVisioRunningCancelStopsAndAbortEndsIt()
        Dim visio As Process = StartOffice("VISIO")
        Dim driver As New UiDriver("btnCancel", "btnAbort")
        Run(driver,
            Sub()
                ' The first Uninstall meets Cancel and throws with Visio still alive. The second
                ' meets Abort, which ends Visio and lets the call return, so Seen gathers one
                ' dialog from each call.
                Assert.Throws(Of InstallException)(Sub() NewSetup("/u").Uninstall(New Hashtable))
                Assert.False(visio.HasExited)
                NewSetup("/u").Uninstall(New Hashtable)
            End Sub)
        Assert.Equal({"frmDialog", "frmDialog"}, driver.Seen)
        Assert.True(visio.WaitForExit(5000))
    End Sub

    <Fact>
    Public Sub InstallWithoutOfficeAsksNothingAndSettingsCancelWritesNothing()
        ' No program is started, so no running-program dialog is expected, and only the settings
        ' form takes the Cancel.
        Dim driver As New UiDriver("btnCancel")
        Run(driver, Sub() NewSetup().Install(New Hashtable))
        Assert.Equal({"frmSetting"}, driver.Seen)
        Assert.Empty(Directory.GetFiles(officeUI))
        Assert.Null(Registry.GetValue(Addin, "Enabled", Nothing))
        ' Cancel must leave this byte at the 1 the constructor wrote.
        Assert.Equal(1, WordSettingsByte())
    End Sub

    <Fact>
    Public Sub SettingsOkAppliesTheTickedOptionsAndEnablesTheAddin()
        Dim driver As New UiDriver("btnOK")
        ' Prepare runs on the form before OK is pressed, so the Word UI and PowerPoint setting
        ' boxes are unticked and all other boxes keep their defaults.
        driver.Prepare =
            Sub(f)
                UiDriver.Find(Of CheckBox)(f, "chbWordUI").Checked = False
                UiDriver.Find(Of CheckBox)(f, "chbPPTSetting").Checked = False
            End Sub
        Run(driver, Sub() NewSetup().Install(New Hashtable))

        ' The unticked Word UI box means only two UI files are written. Sorting makes the
        ' comparison independent of the order GetFiles returns them in.
        Assert.Equal({"Excel.officeUI", "PowerPoint.officeUI"}, Directory.GetFiles(officeUI).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
        Dim excelUI As String = File.ReadAllText(Path.Combine(officeUI, "Excel.officeUI"))
        Assert.Contains("mso:qat", excelUI)
        Assert.DoesNotContain("mso:cmd", excelUI)
        Assert.Equal("1", Registry.GetValue(Addin & "\Excel\QAT", "Setup", Nothing))
        Assert.Equal("1", Registry.GetValue(Addin & "\PowerPoint\QAT", "Setup", Nothing))
        Assert.Null(Registry.GetValue(Addin & "\Word\QAT", "Setup", Nothing))

        Assert.Equal("1", Registry.GetValue(Addin & "\Excel", "SetAppOptions", Nothing))
        ' The QAT and option flags are stored as the string "1", while ViewType is stored as the
        ' integer 7.
        Assert.Equal(7, Registry.GetValue(Addin & "\Word\CustomSetting", "ViewType", Nothing))
        Assert.Equal(0, WordSettingsByte())
        Assert.Null(Registry.GetValue(Addin & "\PowerPoint", "SetAppOptions", Nothing))
        Assert.Equal("1", Registry.GetValue(Addin & "\ShortCut", "Word", Nothing))
        Assert.Null(Registry.GetValue(Addin & "\ShortCut", "PowerPoint", Nothing))
        Assert.Equal("1", Registry.GetValue(Addin, "Enabled", Nothing))
        ' The settings path shows exactly four messages.
        Assert.Equal(4, driver.MessagesShown)
    End Sub

    ' Existing values as "NAME=data;…"; expected is the OPEN value that loads the add-in.
    <Theory>
    <InlineData("", "OPEN", True)>
    <InlineData("OPEN=/R a.xlam;OPEN2=/R b.xlam;OPEN10=/R c.xlam", "OPEN11", False)>
    <InlineData("OPEN=/R a.xlam;OPEN1=/A ""pridetoExcelAddin.Functions""", "OPEN1", True)>
    Public Sub CommitMakesExcelLoadTheAddinAndPatchesWord(existing As String, expected As String, withArgs As Boolean)
        For Each pair As String In existing.Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
            ' Each pair is split at "=" and only its first two parts are kept, so data holding an
            ' "=" would be cut. No row of data has one.
            Registry.SetValue(Office16 & "\Excel\Options", pair.Split("="c)(0), pair.Split("="c)(1))
        Next
        ' The count already includes the Options and Font values from the constructor.
        Dim before As Integer = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\16.0\Excel\Options").ValueCount
        ' The third row also passes the folder and file parameters. That row already holds the
        ' add-in's value under OPEN1, so the value is expected there and not in a new name.
        Dim setup As Global.CustomInstaller.CustomInstaller = If(withArgs, NewSetup("/arg1=/opt/addin/x", "/arg2=pridetoAddin.dllx"), NewSetup())
        setup.Commit(New Hashtable)

        Dim options As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\16.0\Excel\Options")
        Assert.Equal("/A ""pridetoExcelAddin.Functions""", options.GetValue(expected))
        ' Row one writes OPEN into empty options, and row two writes OPEN11 after OPEN, OPEN2 and
        ' OPEN10, so each adds one value. Row three rewrites OPEN1 in place, so the count stays
        ' the same.
        Assert.Equal(before + If(expected = "OPEN1", 0, 1), options.ValueCount)
        ' Whatever the 16.0 options hold, Commit must also set OPEN1 under 14.0.
        Assert.Equal("/A ""pridetoExcelAddin.Functions""", Registry.GetValue(Office14Options, "OPEN1", Nothing))
        Assert.Equal(0, WordSettingsByte())
    End Sub

    <Fact>
    Public Sub CommitLeavesAnotherAddinsOpen1UnderOffice14()
        ' OPEN1 under 14.0 already belongs to another add-in, so Commit must leave its value as it
        ' is.
        Registry.SetValue(Office14Options, "OPEN1", "/R other.xlam")
        NewSetup().Commit(New Hashtable)
        Assert.Equal("/R other.xlam", Registry.GetValue(Office14Options, "OPEN1", Nothing))
    End Sub
End Class
