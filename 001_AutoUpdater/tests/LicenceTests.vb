<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The licence check and the registration record helpers, through the program's own classes. No
' registration key is ever made.
Public Class LicenceTests
    Private ReadOnly regFile As String

    Public Sub New()
        ' Sends the per-user config folder into temp before the path is built. On Mono,
        ' ApplicationData then resolves there rather than in the real profile.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Path.GetTempPath(), "autoupdater-tests"))
        regFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "PRIDETO", "Reg", "config.bat")
        ' xUnit builds a new instance for each test, so every test starts without a registration
        ' file.
        If File.Exists(regFile) Then File.Delete(regFile)
    End Sub

    <Fact>
    Public Sub CheckUserAuthRefusesWithoutRegistration()
        Assert.False(AutoUpdater.common.CheckUserAuth())
    End Sub

    <Fact>
    Public Sub CheckUserAuthRefusesJunkRegistration()
        ' WriteAllText does not create folders, so the Reg folder is made first.
        Directory.CreateDirectory(Path.GetDirectoryName(regFile))
        File.WriteAllText(regFile, "junk")
        Assert.False(AutoUpdater.common.CheckUserAuth())
    End Sub

    <Fact>
    Public Sub AuthHistoryIsReadBackAndMissingGivesMinusOne()
        Dim tick As Integer
        Dim lastDate As New DateTime(2026, 3, 4, 5, 6, 7)
        Assert.True(AutoUpdater.Register.SetAuthHisInfo(42, lastDate))
        Assert.Equal(lastDate, AutoUpdater.Register.GetAuthHisInfo(tick))
        Assert.Equal(42, tick)

        ' Deleting the AuthHis value sends the next read down its missing-record path.
        Using key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\PRIDETO\Office\Addin", True)
            key.DeleteValue("AuthHis")
        End Using
        AutoUpdater.Register.GetAuthHisInfo(tick)
        ' With the value gone, the ByRef tick comes back as -1.
        Assert.Equal(-1, tick)
    End Sub

    <Fact>
    Public Sub PasswordIsDecryptedBack()
        Dim secret As String = AutoUpdater.Register.EncryptPassword("p@ss word")
        ' Checks that encryption changed the text before checking the round trip.
        Assert.NotEqual("p@ss word", secret)
        Assert.Equal("p@ss word", AutoUpdater.Register.DecryptPassword(secret))
    End Sub
End Class
