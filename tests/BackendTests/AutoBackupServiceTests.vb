Imports System.IO
Imports AutoBackupService
Imports Xunit

''' <summary>
''' 003's Service1 as mono-service drives it, with its files in the AutomatedFTP folder of the common
''' application data folder, against the FTP and mail servers of .ci/run.
''' </summary>
Public Class AutoBackupServiceTests
    Implements IClassFixture(Of AutomatedFtpFolder)
    ''' <summary>
    ''' The fixture has already moved any earlier AutomatedFTP folder aside, so every file the
    ''' service reads or writes here starts from what the constructor installs.
    ''' </summary>
    Private ReadOnly SettingFiles As String = AutomatedFtpFolder.Folder
    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so each test gets its own empty
    ''' source folder under the temp path.
    ''' </summary>
    Private ReadOnly LocalPath As String = NewFolder()
    Private ReadOnly LogFile As String = Path.Combine(SettingFiles, "updatelog.xml")
    Private ReadOnly SettingsFile As String = Path.Combine(SettingFiles, "FTPSettings.xml")
    Private ReadOnly NextUploadFile As String = Path.Combine(SettingFiles, "NextUpload.xml")
    ''' <summary>
    ''' Zips wait here between zipping and upload; the tests expect it emptied after a successful
    ''' upload and still holding the zip after a failed one.
    ''' </summary>
    Private ReadOnly TempZip As String = Path.Combine(SettingFiles, "TempZip")

    ''' <summary>
    ''' Runs before every test. Install copies the three shipped settings files over, deletes the
    ''' log, error and flow files and the TempZip folder left by an earlier test, and empties the
    ''' server's backup folder. LocalPath is then pointed at this test's folder.
    ''' </summary>
    Public Sub New()
        Install(Path.Combine(Shipped, "AutomatedFTP"), SettingFiles, "FTPSettings.xml", "NextUpload.xml", "EmailSetting.xml")
        SetKeys(SettingsFile, "LocalPath", LocalPath)
    End Sub

    <Fact>
    Public Sub StartLogsReadsTheSettingsAndCreatesTheLog()
        Dim service As Service1 = Started(Of Service1)()
        ' Month and year are joined without padding, so month 3 gives AppFlow_3 followed by the
        ' four-digit year.
        Dim flow As String = Path.Combine(SettingFiles, "AppFlow_" & Now.Month & Now.Year & ".txt")
        Assert.Contains("ServiceStarted", File.ReadAllText(flow))
        Assert.Equal("127.0.0.1", service.StrRemoteHost)
        Assert.Equal(LocalPath, service.StrLocalPath)
        ' Pins the exact string Service1 builds: the common application data folder as Mono
        ' reports it on this host, then a backslash, then TempZip.
        Assert.Equal("/usr/share/AutomatedFTP\TempZip", service.TempFolder)
        Assert.True(File.Exists(LogFile))
    End Sub

    ''' <summary>
    ''' beta.log is 100000 bytes and is still expected on the server, so this service takes files of
    ''' that size.
    ''' </summary>
    <Fact>
    Public Sub DueTickZipsUploadsLogsMailsAndMovesTheUploadTime()
        WriteFile(LocalPath, "alpha.txt", 100)
        WriteFile(LocalPath, "beta.log", 100000)
        Dim mails As Integer = MailCount()
        Dim service As Service1 = Started(Of Service1)()
        ' Built the way Tick builds its stamp, to whole seconds, so within the same second the two
        ' agree and CDate round-trips it exactly. The last assertion expects the next upload one
        ' day after this due time, not one day after now.
        Dim dueAt As Date = CDate(Stamp(Now.AddHours(-1)))
        Tick(service, NextUploadFile, True)

        Assert.True(OnFtp("alpha.zip") And OnFtp("beta.zip"))
        Assert.Equal("Uploaded", LogStatus(LogFile)("alpha.zip"))
        Assert.Equal("Uploaded", LogStatus(LogFile)("beta.zip"))
        Assert.Empty(Directory.GetFiles(TempZip))
        ' One mail for the whole tick, naming the uploaded files.
        Assert.Equal(mails + 1, MailCount())
        Assert.Contains("alpha.zip", LastMail())
        Assert.Equal(dueAt.AddDays(1), CDate(FirstRow(NextUploadFile)("UploadTime")))
    End Sub

    <Fact>
    Public Sub SelectionGoesByLastWriteAndForeverTakesOldFiles()
        ' A last write 7 days back is expected to be taken and 8 days back to be skipped under the
        ' shipped Created_Within setting.
        WriteFile(LocalPath, "recent.txt", 10, 7)
        WriteFile(LocalPath, "old.txt", 10, 8)
        Dim service As Service1 = Started(Of Service1)()
        Tick(service, NextUploadFile, True)
        Assert.True(OnFtp("recent.zip"))
        Assert.False(OnFtp("old.zip"))

        ' Changed in the file, not on the service, so the next tick is expected to read
        ' FTPSettings.xml again.
        SetKeys(SettingsFile, "Created_Within", "Forever")
        Tick(service, NextUploadFile, True)
        Assert.True(OnFtp("old.zip"))
    End Sub

    <Fact>
    Public Sub FailedUploadIsLoggedRetryAndUploadedOnALaterTick()
        WriteFile(LocalPath, "gamma.txt", 100)
        ' Without the remote backup folder the upload fails, which is expected to be logged as
        ' Retry with the zip kept in TempZip.
        Directory.Delete(Path.Combine(FtpRoot, "backup"))
        Dim service As Service1 = Started(Of Service1)()
        Tick(service, NextUploadFile, True)
        Assert.Equal("Retry", LogStatus(LogFile)("gamma.zip"))
        Assert.True(File.Exists(Path.Combine(TempZip, "gamma.zip")))

        Dim mails As Integer = MailCount()
        Directory.CreateDirectory(Path.Combine(FtpRoot, "backup"))
        ' Not due: the retry is still expected on this tick, with one mail once gamma.zip is up.
        Tick(service, NextUploadFile, False)
        Assert.True(OnFtp("gamma.zip"))
        Assert.Equal("Uploaded", LogStatus(LogFile)("gamma.zip"))
        Assert.False(File.Exists(Path.Combine(TempZip, "gamma.zip")))
        Assert.Equal(mails + 1, MailCount())
        Assert.Contains("gamma.zip", LastMail())
    End Sub

    <Fact>
    Public Sub ATempPathWithoutTempZipIsRetriedFromTempZip()
        ' TempPath names the settings folder itself; the retry is still expected to find gamma.zip
        ' in TempZip under it and remove it once uploaded.
        SetKeys(SettingsFile, "TempPath", SettingFiles)
        WriteFile(LocalPath, "gamma.txt", 100)
        Directory.Delete(Path.Combine(FtpRoot, "backup"))
        Dim service As Service1 = Started(Of Service1)()
        Tick(service, NextUploadFile, True)
        Directory.CreateDirectory(Path.Combine(FtpRoot, "backup"))
        Tick(service, NextUploadFile, False)
        Assert.True(OnFtp("gamma.zip"))
        Assert.False(File.Exists(Path.Combine(TempZip, "gamma.zip")))
    End Sub

    <Fact>
    Public Sub ASourceZipLeftInTempZipByAFailedRunIsReplacedAndUploaded()
        ' A source that is already a zip keeps its name, so the failed run leaves delta.zip in
        ' TempZip and the next due tick must replace that leftover before uploading.
        WriteFile(LocalPath, "delta.zip", 100)
        Directory.Delete(Path.Combine(FtpRoot, "backup"))
        Dim service As Service1 = Started(Of Service1)()
        Tick(service, NextUploadFile, True)
        Assert.True(File.Exists(Path.Combine(TempZip, "delta.zip")))
        Directory.CreateDirectory(Path.Combine(FtpRoot, "backup"))
        Tick(service, NextUploadFile, True)
        Assert.True(OnFtp("delta.zip"))
    End Sub

    <Fact>
    Public Sub ARunWithNothingToUploadOnAnEmptyLogLeavesTheLogForTheNextRun()
        Dim service As Service1 = Started(Of Service1)()
        ' Emptying TempZip after start leaves the first due tick nothing to zip or retry; the
        ' second tick then shows that the log left by that empty run still takes new rows.
        EmptyFolder(TempZip)
        Tick(service, NextUploadFile, True)
        WriteFile(LocalPath, "epsilon.txt", 100)
        Tick(service, NextUploadFile, True)
        Assert.Equal("Uploaded", LogStatus(LogFile)("epsilon.zip"))
    End Sub

    <Fact>
    Public Sub OldUploadsAreDeletedFromTheServerButNeverWithForever()
        WriteFile(Path.Combine(FtpRoot, "backup"), "old.zip", 10)
        WriteFile(Path.Combine(FtpRoot, "backup"), "new.zip", 10)
        ' Logged 7 and 6 days ago: with Created_Within 7 the 7-day row is old enough to delete and
        ' the 6-day row is not.
        WriteLog(LogFile, {"old.zip", Today.AddDays(-7).ToShortDateString, "Uploaded"}, {"new.zip", Today.AddDays(-6).ToShortDateString, "Uploaded"})
        Dim service As Service1 = Started(Of Service1)()
        ' The field is set on the service and delete_uploaded_file is called on its own, without a
        ' tick.
        service.created_within = "Forever"
        service.delete_uploaded_file()
        Assert.True(OnFtp("old.zip"))

        service.created_within = "7"
        service.delete_uploaded_file()
        Assert.False(OnFtp("old.zip"))
        Assert.True(OnFtp("new.zip"))
        Assert.Equal("Deleted", LogStatus(LogFile)("old.zip"))
    End Sub

    <Fact>
    Public Sub StatusMailGoesToItsPortAndAsksForSslOnlyOn587()
        Dim rows As New DataTable
        For Each column As String In {"FileName", "Created_Date", "Uploaded_Date", "Deleted_Date", "Status"}
            rows.Columns.Add(column)
        Next
        ' Values go in column order: file name, created, uploaded, an empty deleted date, status.
        rows.Rows.Add("report.zip", "12/1/2026", "12/1/2026", "", "Uploaded")
        Dim mails As Integer = MailCount()
        Assert.True(New SendEMail().sendMail(rows))
        Assert.Equal(mails + 1, MailCount())
        Assert.Contains("report.zip", LastMail())

        ' On port 587 sendMail is expected to ask for SSL. The local mail server offers none, so
        ' it returns False, sends nothing and writes the refusal to Errors.txt.
        SetRow(Path.Combine(SettingFiles, "EmailSetting.xml"), "port", "587")
        Assert.False(New SendEMail().sendMail(rows))
        Assert.Equal(mails + 1, MailCount())
        Assert.Contains("does not support secure connections", File.ReadAllText(Path.Combine(SettingFiles, "Errors.txt")))
    End Sub

    <Fact>
    Public Sub InstallUtilRunsTheProjectInstallerToItsEnd()
        ' Runs Mono's installutil from the test output folder on the shipped executable. Exit code
        ' 0 and OnCommitted in its output show the installer went through its commit step.
        Dim start As New ProcessStartInfo("mono", "/usr/lib/mono/4.5/installutil.exe AutoBackupService.exe") With {
            .WorkingDirectory = Shipped, .UseShellExecute = False, .RedirectStandardOutput = True}
        Using installUtil As Process = Process.Start(start)
            ' Reading the output to its end before WaitForExit keeps a full output pipe from
            ' blocking the child process.
            Dim output As String = installUtil.StandardOutput.ReadToEnd()
            installUtil.WaitForExit()
            Assert.Equal(0, installUtil.ExitCode)
            Assert.Contains("OnCommitted", output)
        End Using
    End Sub
End Class

''' <summary>
''' Puts the AutomatedFTP folder that the tests found aside before they run and back after them, so
''' that their settings, log and files do not stay behind for the service that README installs.
''' </summary>
Public Class AutomatedFtpFolder
    Implements IDisposable
    Public Shared ReadOnly Folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "AutomatedFTP")
    Private ReadOnly Aside As String = Folder & ".before-tests"

    Public Sub New()
        ' xUnit makes one fixture for the class before its first test, so the folder is moved
        ' aside once for all of them.
        If Directory.Exists(Folder) Then Directory.Move(Folder, Aside)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Deleted before the move back, because Directory.Move fails when the destination already
        ' exists.
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        If Directory.Exists(Aside) Then Directory.Move(Aside, Folder)
    End Sub
End Class
