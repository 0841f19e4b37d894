Imports System.IO
Imports Onlinebackup
Imports Xunit

''' <summary>
''' 001's Service1 as mono-service drives it: OnStart, then the timer's Elapsed handler, against the
''' FTP and mail servers of .ci/run, with its files beside the executable.
''' </summary>
Public Class OnlinebackupTests
    ''' <summary>
    ''' A fresh empty source folder for each test instance.
    ''' </summary>
    Private ReadOnly LocalPath As String = NewFolder()
    ''' <summary>
    ''' This service keeps its files beside the executable, where Install clears and refills them
    ''' before each test.
    ''' </summary>
    Private ReadOnly LogFile As String = Path.Combine(AppDir, "updatelog.xml")
    Private ReadOnly NextUploadFile As String = Path.Combine(AppDir, "NextUpload.xml")
    ''' <summary>
    ''' Zips waiting for upload are kept here.
    ''' </summary>
    Private ReadOnly TempFolder As String = Path.Combine(AppDir, "Temp")

    Public Sub New()
        ' Copies straight from the test output folder, where these settings ship, Setting.xml for
        ' mail among them.
        Install(Shipped, AppDir, "FTPSettings.xml", "NextUpload.xml", "Setting.xml")
        SetKeys(Path.Combine(AppDir, "FTPSettings.xml"), "LocalPath", LocalPath)
    End Sub

    <Fact>
    Public Sub StartReadsTheSettingsAndCreatesTheLog()
        Dim service As Service1 = Started(Of Service1)()
        Assert.Equal("127.0.0.1", service.StrRemoteHost)
        ' Kept as stored, with two leading backslashes.
        Assert.Equal("\\backup", service.StrRemotePath)
        Assert.Equal(LocalPath, service.StrLocalPath)
        Assert.Equal("7", service.created_within)
        Assert.True(File.Exists(LogFile))
    End Sub

    <Fact>
    Public Sub DueTickZipsUploadsLogsMailsAndMovesTheUploadTime()
        WriteFile(LocalPath, "alpha.txt", 100)
        WriteFile(LocalPath, "beta.log", 200)
        ' A name without an extension is still zipped, as notes.zip.
        WriteFile(LocalPath, "notes", 300)
        Dim mails As Integer = MailCount()
        Dim service As Service1 = Started(Of Service1)()
        ' Built the way Tick builds its stamp, so the expected next upload is exactly one day
        ' after it.
        Dim dueAt As Date = CDate(Stamp(Now.AddHours(-1)))
        Tick(service, NextUploadFile, True)

        Assert.True(OnFtp("alpha.zip") And OnFtp("beta.zip") And OnFtp("notes.zip"))
        Assert.Equal("Uploaded", LogStatus(LogFile)("alpha.zip"))
        Assert.Equal("Uploaded", LogStatus(LogFile)("beta.zip"))
        Assert.Empty(Directory.GetFiles(TempFolder))
        Assert.Equal(mails + 1, MailCount())
        Assert.Contains("beta.zip", LastMail())
        Assert.Equal(dueAt.AddDays(1), CDate(FirstRow(NextUploadFile)("UploadTime")))
    End Sub

    <Fact>
    Public Sub SelectionSkipsLargeOldAndUploadedFilesAndForeverTakesOldOnes()
        ' 52399 bytes is expected to go and 52400 not, so the size limit lies between the two.
        WriteFile(LocalPath, "small.txt", 52399)
        WriteFile(LocalPath, "large.txt", 52400)
        WriteFile(LocalPath, "old.txt", 10, 8)
        ' done.txt is fresh and small, but its zip is already logged Uploaded today, so it must be
        ' skipped.
        WriteFile(LocalPath, "done.txt", 10)
        WriteLog(LogFile, {"done.zip", Today.ToShortDateString, "Uploaded"})
        Dim service As Service1 = Started(Of Service1)()
        Tick(service, NextUploadFile, True)
        Assert.True(OnFtp("small.zip"))
        Assert.False(OnFtp("large.zip") Or OnFtp("old.zip") Or OnFtp("done.zip"))

        ' Set on the field, not in the file. The second tick is expected to take old.txt, so it
        ' must keep this value rather than read Created_Within again from FTPSettings.xml.
        service.created_within = "Forever"
        Tick(service, NextUploadFile, True)
        Assert.True(OnFtp("old.zip"))
        Assert.False(OnFtp("large.zip") Or OnFtp("done.zip"))
    End Sub

    <Fact>
    Public Sub FailedUploadIsLoggedRetryAndUploadedOnALaterTick()
        WriteFile(LocalPath, "gamma.txt", 100)
        ' Without the remote folder the upload fails; the zip is expected to stay in Temp, logged
        ' Retry, until a later tick that is not due uploads it.
        Directory.Delete(Path.Combine(FtpRoot, "backup"))
        Dim service As Service1 = Started(Of Service1)()
        Tick(service, NextUploadFile, True)
        Assert.Equal("Retry", LogStatus(LogFile)("gamma.zip"))
        Assert.True(File.Exists(Path.Combine(TempFolder, "gamma.zip")))

        Dim mails As Integer = MailCount()
        Directory.CreateDirectory(Path.Combine(FtpRoot, "backup"))
        Tick(service, NextUploadFile, False)
        Assert.True(OnFtp("gamma.zip"))
        Assert.Equal("Uploaded", LogStatus(LogFile)("gamma.zip"))
        Assert.False(File.Exists(Path.Combine(TempFolder, "gamma.zip")))
        Assert.Equal(mails + 1, MailCount())
        Assert.Contains("gamma.zip", LastMail())
    End Sub

    <Fact>
    Public Sub ARunWithNothingToUploadOnAnEmptyLogLeavesTheLogForTheNextRun()
        Dim service As Service1 = Started(Of Service1)()
        ' Empties Temp after start, so the first due tick has nothing to zip or retry.
        EmptyFolder(TempFolder)
        Tick(service, NextUploadFile, True)
        WriteFile(LocalPath, "delta.txt", 100)
        Tick(service, NextUploadFile, True)
        Assert.Equal("Uploaded", LogStatus(LogFile)("delta.zip"))
    End Sub

    <Fact>
    Public Sub UploadCountsOnlyWhenTheRemoteSizeEqualsTheZip()
        Dim service As Service1 = Started(Of Service1)()
        ' EmptyFolder returns the folder it cleared, so the first zip lands in a clean Temp.
        WriteFile(EmptyFolder(TempFolder), "same.zip", 30)
        WriteFile(Path.Combine(FtpRoot, "backup"), "same.zip", 30)
        WriteFile(TempFolder, "short.zip", 30)
        WriteFile(Path.Combine(FtpRoot, "backup"), "short.zip", 20)
        ' checkuploadedfilesize is private; CallMember finds it by name and argument count and
        ' passes the server path and the local name under Temp. Equal sizes count as uploaded; 20
        ' bytes against 30 does not.
        Assert.True(CallMember(service, "checkuploadedfilesize", "/backup/same.zip", "same.zip"))
        Assert.False(CallMember(service, "checkuploadedfilesize", "/backup/short.zip", "short.zip"))
    End Sub

    <Fact>
    Public Sub OldUploadsAreDeletedFromTheServerButNeverWithForever()
        WriteFile(Path.Combine(FtpRoot, "backup"), "old.zip", 10)
        WriteFile(Path.Combine(FtpRoot, "backup"), "new.zip", 10)
        WriteLog(LogFile, {"old.zip", Today.AddDays(-7).ToShortDateString, "Uploaded"}, {"new.zip", Today.AddDays(-6).ToShortDateString, "Uploaded"})
        Dim service As Service1 = Started(Of Service1)()
        ' Set on the field and tried alone, without a tick; with Forever nothing on the server is
        ' deleted.
        service.created_within = "Forever"
        service.delete_uploaded_file()
        Assert.True(OnFtp("old.zip"))

        service.created_within = "7"
        service.delete_uploaded_file()
        Assert.False(OnFtp("old.zip"))
        Assert.True(OnFtp("new.zip"))
        Assert.Equal("Deleted", LogStatus(LogFile)("old.zip"))
        ' The 6-day row keeps its Uploaded status.
        Assert.Equal("Uploaded", LogStatus(LogFile)("new.zip"))
    End Sub

    <Fact>
    Public Sub StatusMailCarriesTheRowsToTheSettingsRecipients()
        ' A cc set in Setting.xml is expected in the mail itself.
        SetRow(Path.Combine(AppDir, "Setting.xml"), "cc", "audit@localhost")
        Dim rows As New DataTable
        For Each column As String In {"FileName", "Created_Date", "Uploaded_Date", "Deleted_Date", "Status"}
            rows.Columns.Add(column)
        Next
        rows.Rows.Add("report.zip", "12/1/2026", "12/1/2026", "", "Uploaded")
        Dim mails As Integer = MailCount()
        Assert.True(New SendEMail().sendMail(rows))
        Assert.Equal(mails + 1, MailCount())
        Dim mail As String = LastMail()
        Assert.Contains("report.zip", mail)
        Assert.Contains("audit@localhost", mail)
        Assert.Contains("Backup Status", mail)
    End Sub

    <Fact>
    Public Sub ErrorsAndFlowAreLoggedBesideTheExecutable()
        ' Without FTPSettings.xml, OnStart is expected to log the failure rather than throw:
        ' Errors.txt names the form and AppFlow.txt, which has no month in its name here, records
        ' the failed step.
        File.Delete(Path.Combine(AppDir, "FTPSettings.xml"))
        Started(Of Service1)()
        Assert.Contains("Form Name : GetFtpdata", File.ReadAllText(Path.Combine(AppDir, "Errors.txt")))
        Assert.Contains("GetFtpdata :Failed", File.ReadAllText(Path.Combine(AppDir, "AppFlow.txt")))
    End Sub
End Class
