Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports zipanduploadproject
Imports Xunit

''' <summary>
''' The settings window as the program opens it (its MyApplication, with Windows authentication),
''' on 001's files beside the executable, against the FTP and mail servers of .ci/run. Each test runs
''' on a thread of its own, where every message box is read and answered.
''' </summary>
Public Class WindowTests
    Private ReadOnly LocalPath As String = NewFolder()
    Private ReadOnly SettingsFile As String = Path.Combine(AppDir, "FTPSettings.xml")
    Private ReadOnly LogFile As String = Path.Combine(AppDir, "updatelog.xml")
    ''' <summary>
    ''' Texts of the message boxes shown during the current Click, in the order they appeared.
    ''' </summary>
    Private ReadOnly Boxes As New List(Of String)
    ''' <summary>
    ''' The result given to every message box; Yes answers the save question in the email test.
    ''' </summary>
    Private Answer As DialogResult = DialogResult.Yes

    Public Sub New()
        Install(Shipped, AppDir, "FTPSettings.xml", "NextUpload.xml", "Setting.xml")
        SetKeys(SettingsFile, "LocalPath", LocalPath)
        ' Two Deleted rows around one Uploaded row, which the grid and clear-log assertions count
        ' on.
        WriteLog(LogFile, {"a.zip", "12/1/2026", "Deleted"}, {"b.zip", "12/2/2026", "Uploaded"}, {"c.zip", "12/3/2026", "Deleted"})
    End Sub

    ''' <summary>
    ''' Runs body on its own STA thread, as WinForms needs for dialogs such as the folder browser.
    ''' An exception there is caught and thrown again on the test thread. The one-minute Join fails
    ''' a test whose box was never closed instead of letting it hang.
    ''' </summary>
    Private Sub Open(ByVal body As Action(Of Form1))
        Dim failure As Exception = Nothing
        Dim ui As New Thread(
            Sub()
                Try
                    Dim app As New zipanduploadproject.My.MyApplication
                    ' Builds Form1 as the program's startup does, without Run, so messages are
                    ' pumped only inside modal loops and DoEvents.
                    CallMember(app, "OnCreateMainForm")
                    Dim window As Form1 = app.GetType().GetProperty("MainForm", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(app)
                    Dim watch As New System.Windows.Forms.Timer With {.Interval = 50}
                    AddHandler watch.Tick, AddressOf AnswerBoxes
                    ' A WinForms timer ticks on this thread only while messages are pumped, which
                    ' each modal message box does, so AnswerBoxes runs while a box is open and
                    ' closes it.
                    watch.Start()
                    window.Show()
                    body(window)
                    watch.Stop()
                    ' The window's own Timer1 reloads the grid; it is stopped as well, so nothing
                    ' ticks after the body.
                    window.Timer1.Stop()
                    window.Dispose()
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        Assert.True(ui.Join(TimeSpan.FromMinutes(1)), "the window hung")
        ' The original exception stays inside as the inner exception.
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    Private Sub AnswerBoxes(ByVal sender As Object, ByVal e As EventArgs)
        ' Copied to an array first, because closing a form changes OpenForms during the loop.
        For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToArray()
            ' Message boxes are recognised by this type name, and their text is read from its
            ' private msgbox_text field; setting DialogResult on a modal form closes it.
            If box.GetType().Name = "MessageBoxForm" Then
                Boxes.Add(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                box.DialogResult = Answer
            Else
                ' Other modal forms, such as the folder browser, are closed with OK.
                box.DialogResult = DialogResult.OK
            End If
        Next
    End Sub

    ''' <summary>Clicks button, on its tab as a user does, and returns the message boxes it showed.</summary>
    Private Function Click(ByVal button As Button) As String()
        Boxes.Clear()
        ' A button on an unselected tab page cannot be selected, and PerformClick does nothing for
        ' such a button, so its tab is brought up first.
        If TypeOf button.Parent Is TabPage Then CType(button.Parent.Parent, TabControl).SelectedTab = button.Parent
        button.PerformClick()
        ' Each modal box is closed before PerformClick returns, so every box from this click is
        ' already in the list.
        Return Boxes.ToArray()
    End Function

    <Fact>
    Public Sub OpeningFillsTheSettingsTheLogAndTheEmailFields()
        Open(Sub(window)
                 Assert.Equal("127.0.0.1", window.txthost.Text)
                 Assert.Equal("backup", window.txtuid.Text)
                 Assert.Equal("backup", window.txtremotefolder.Text)
                 Assert.Equal(LocalPath, window.txtlocalpath.Text)
                 Assert.Equal("7", window.cmbdays.Text)
                 Assert.Equal("02", window.cmbUploadTime.Text)
                 ' Three rows from the constructor's log, Deleted ones included.
                 Assert.Equal(3, window.dglog.Rows.Count)
                 Assert.Equal("b.zip", window.dglog.Rows(1).Cells("Colfilename").Value)
                 ' The first column stays hidden.
                 Assert.False(window.dglog.Columns(0).Visible)
                 Assert.Equal("backup@localhost.localdomain", window.txtTo.Text)
                 Assert.Equal("127.0.0.1", window.txtSMTP.Text)
                 ' Host is changed in the file after opening; GetFTPData is expected to read
                 ' FTPSettings.xml again on each call.
                 SetKeys(SettingsFile, "Host", "localhost")
                 window.GetFTPData()
                 Assert.Equal("localhost", window.StrRemoteHost)
             End Sub)
    End Sub

    <Fact>
    Public Sub TestConnectionChecksEachFieldThenLogsIn()
        Open(Sub(window)
                 ' A single space counts as blank. Host, user and password are checked in that
                 ' order, each with one box, before any login.
                 window.txthost.Text = " "
                 Assert.Equal({"Host Address cannot be blank"}, Click(window.bttest))
                 window.txthost.Text = "127.0.0.1"
                 window.txtuid.Text = ""
                 Assert.Equal({"User id cannot be blank"}, Click(window.bttest))
                 window.txtuid.Text = "backup"
                 window.txtpwd.Text = ""
                 Assert.Equal({"Password cannot be blank"}, Click(window.bttest))
                 window.txtpwd.Text = "wrong"
                 ' A refused login surfaces as one box carrying the server's reply after this
                 ' prefix.
                 Assert.StartsWith("Message from FTP Server was: ", Click(window.bttest).Single())
                 window.txtpwd.Text = "backup"
                 Assert.Equal({"Login successful"}, Click(window.bttest))
             End Sub)
    End Sub

    <Fact>
    Public Sub RetestFindsTheSavedRemotePathOrAsksToCreateIt()
        Open(Sub(window)
                 Assert.Equal({"Login successful"}, Click(window.btretest))
                 ' Retest uses the saved StrRemotePath, not the text box. The FTP class turns
                 ' \\nothere into /nothere, finds no such folder, and the window asks for it to be
                 ' created.
                 window.StrRemotePath = "\\nothere"
                 Assert.Equal({"Cannot find remote path. Please create it."}, Click(window.btretest))
             End Sub)
    End Sub

    <Fact>
    Public Sub UpdateWritesTheFtpSettingsThenTakesTheRestartStep()
        Open(Sub(window)
                 window.txthost.Text = ""
                 ' A blank host stops the update with one box, and nothing is written.
                 Assert.Equal({"Please Provide Host Address"}, Click(window.btupd))
                 window.txthost.Text = "localhost"
                 window.txtpwd.Text = "secret"
                 window.txtremotefolder.Text = "backup\daily"
                 ' The settings are written before the restart step, whose single box is all this
                 ' click shows; the file is checked after the window is gone.
                 Dim restart As String = Click(window.btupd).Single()
                 Assert.Contains("not implemented", restart)
             End Sub)
        Assert.Equal("localhost", KeyValue(SettingsFile, "Host"))
        ' UserName keeps its shipped value. RemotePath is stored exactly as typed, without the
        ' leading backslashes that Create Folder adds.
        Assert.Equal("backup", KeyValue(SettingsFile, "UserName"))
        Assert.Equal("secret", KeyValue(SettingsFile, "Password"))
        Assert.Equal("backup\daily", KeyValue(SettingsFile, "RemotePath"))
    End Sub

    <Fact>
    Public Sub CreateFolderWalksEachSegmentAndSavesTheRemotePath()
        ' a already exists on the server with a file in it, so creating a\b\c must walk into it
        ' rather than replace it.
        WriteFile(EmptyFolder(Path.Combine(FtpRoot, "a")), "keep.txt", 1)
        Open(Sub(window)
                 window.txtremotefolder.Text = " "
                 Assert.Equal({"Remote Directory Name cannot be blank"}, Click(window.btcreate))
                 window.txtremotefolder.Text = "a\b\c"
                 Assert.Equal({"Directory created Successfully"}, Click(window.btcreate))
             End Sub)
        Assert.True(Directory.Exists(Path.Combine(FtpRoot, "a", "b", "c")))
        Assert.True(File.Exists(Path.Combine(FtpRoot, "a", "keep.txt")))
        ' The saved path gets two leading backslashes in front of the typed a\b\c.
        Assert.Equal("\\a\b\c", KeyValue(SettingsFile, "RemotePath"))
    End Sub

    <Fact>
    Public Sub BrowsePutsTheChosenFolderInAndClearEmptiesTheBackupFields()
        Dim chosen As String = NewFolder()
        Open(Sub(window)
                 ' AnswerBoxes closes the dialog's modal form with OK, so the preset path comes
                 ' back as the choice.
                 window.FolderBrowserDialog1.SelectedPath = chosen
                 Click(window.btbrowse)
                 Assert.Equal(chosen, window.txtlocalpath.Text)
                 Click(window.btclear)
                 ' Clear empties the local path, the remote folder and the days together.
                 Assert.Equal("", window.txtlocalpath.Text & window.txtremotefolder.Text & window.cmbdays.Text)
             End Sub)
    End Sub

    <Fact>
    Public Sub UpdateBackupSettingsChecksCreatesTheFolderAndSetsTheNextUpload()
        Dim uploadHour As Integer = Now.Hour
        ' EmptyFolder followed by Delete leaves no daily folder on the server, so the update has
        ' to create it.
        Directory.Delete(EmptyFolder(Path.Combine(FtpRoot, "daily")))
        Open(Sub(window)
                 window.txtlocalpath.Text = ""
                 Assert.Equal({"Local Folder Path cannot be blank"}, Click(window.btreupdate))
                 window.txtlocalpath.Text = LocalPath
                 ' No selected item counts as invalid days; this is checked after the local path.
                 window.cmbdays.SelectedIndex = -1
                 Assert.Equal({"Please Select Valid Days"}, Click(window.btreupdate))
                 window.cmbdays.Text = "30"
                 window.cmbUploadTime.Text = uploadHour.ToString("00")
                 window.txtremotefolder.Text = "daily"
                 Dim shown As String() = Click(window.btreupdate)
                 ' The remote folder is created first, and the restart step's box follows.
                 Assert.Equal("Directory created Successfully", shown(0))
                 Assert.Contains("not implemented", shown(1))
             End Sub)
        Assert.True(Directory.Exists(Path.Combine(FtpRoot, "daily")))
        ' Stored with two leading backslashes, as Create Folder stores it.
        Assert.Equal("\\daily", KeyValue(SettingsFile, "RemotePath"))
        Assert.Equal(LocalPath, KeyValue(SettingsFile, "LocalPath"))
        Assert.Equal("30", KeyValue(SettingsFile, "Created_Within"))
        Assert.Equal(uploadHour.ToString("00"), KeyValue(SettingsFile, "Upload_Time"))
        ' Expected tomorrow at the chosen hour: with uploadHour taken from now, for example 14,
        ' the next upload is Today plus one day plus 14 hours.
        Assert.Equal(Today.AddDays(1).AddHours(uploadHour), CDate(FirstRow(Path.Combine(AppDir, "NextUpload.xml"))("UploadTime")))
    End Sub

    <Fact>
    Public Sub TestEmailChecksTheFieldsSendsAndOffersToSave()
        Dim mails As Integer = MailCount()
        Open(Sub(window)
                 window.txtTo.Text = ""
                 ' "ops" in To and "bcc" in Bcc fail the same address check, so Bcc is checked
                 ' whenever it is not blank.
                 Assert.Equal({"Alert to email cannot be blank"}, Click(window.btnTestEmail))
                 window.txtTo.Text = "ops"
                 Assert.Equal({"Please enter valid Email id"}, Click(window.btnTestEmail))
                 window.txtTo.Text = "ops@localhost.localdomain"
                 window.txtBcc.Text = "bcc"
                 Assert.Equal({"Please enter valid Email id"}, Click(window.btnTestEmail))
                 window.txtBcc.Text = ""
                 window.txtSMTP.Text = "127.0.0.2"
                 Assert.DoesNotContain("Email has been sent successfully", Click(window.btnTestEmail))
                 window.txtSMTP.Text = "127.0.0.1"
                 Dim shown As String() = Click(window.btnTestEmail)
                 ' Success comes first, then the save question, which Answer meets with Yes, then
                 ' the restart step's box.
                 Assert.Equal({"Email has been sent successfully", "Do you want to save these settings? "}, shown.Take(2))
                 Assert.Contains("not implemented", shown(2))
             End Sub)
        Assert.Equal(mails + 1, MailCount())
        Assert.Contains("Subject: Test Mail", LastMail())
        ' Answering Yes saved the To address into Setting.xml.
        Assert.Equal("ops@localhost.localdomain", FirstRow(Path.Combine(AppDir, "Setting.xml"))("alertemail"))
    End Sub

    <Fact>
    Public Sub EmailUpdateWritesTheSettingsThatTheServiceReads()
        Dim settingFile As String = Path.Combine(AppDir, "Setting.xml")
        Open(Sub(window)
                 ' A folder under Setting.xml's name makes writing the file fail, and the single
                 ' box is expected to name the file. Finally puts the real file back before the
                 ' next step.
                 File.Move(settingFile, settingFile & ".saved")
                 Directory.CreateDirectory(settingFile)
                 Try
                     Assert.Contains("Setting.xml", Click(window.btnEmailUpdate).Single())
                 Finally
                     Directory.Delete(settingFile)
                     File.Move(settingFile & ".saved", settingFile)
                 End Try
                 window.txtTo.Text = "ops@localhost.localdomain"
                 window.txtCC.Text = "audit@localhost.localdomain"
                 window.txtSMTP.Text = "localhost"
                 window.txtEmailPwd.Text = "secret"
                 Assert.Contains("not implemented", Click(window.btnEmailUpdate).Single())
             End Sub)
        ' The service's SendEMail reads what the window wrote, so both agree on Setting.xml's
        ' layout. A Bcc left blank reads back empty, and the user name keeps its shipped value.
        Dim service As New Onlinebackup.SendEMail
        Assert.True(service.View())
        Assert.Equal("ops@localhost.localdomain", service.Alerttoemail)
        Assert.Equal("audit@localhost.localdomain", service.CC)
        Assert.Equal("", service.BCC)
        Assert.Equal("localhost", service.Smtpserver)
        Assert.Equal("backup", service.Smtpusername)
        Assert.Equal("secret", service.Smtppassword)
    End Sub

    <Fact>
    Public Sub ClearLogRemovesTheDeletedRowsAndTheTimerReloadsTheGrid()
        Open(Sub(window)
                 ' Clear Log drops both Deleted rows from the file and from the grid.
                 Click(window.btnClearLog)
                 Assert.Equal({"b.zip"}, LogStatus(LogFile).Keys)
                 Assert.Equal(1, window.dglog.Rows.Count)

                 ' A new log is written behind the window's back. With Timer1 at 100 ms and
                 ' DoEvents pumping, it is expected to reach the grid within ten seconds, Retry
                 ' rows included.
                 WriteLog(LogFile, {"d.zip", "12/4/2026", "Uploaded"}, {"e.zip", "12/5/2026", "Retry"})
                 window.Timer1.Interval = 100
                 Dim waitUntil As Date = Now.AddSeconds(10)
                 While window.dglog.Rows.Count <> 2 AndAlso Now < waitUntil
                     Application.DoEvents()
                 End While
                 Assert.Equal("e.zip", window.dglog.Rows(1).Cells("Colfilename").Value)
             End Sub)
    End Sub

    <Fact>
    Public Sub SupportLinksGoToProcessStartAndCloseEndsTheProgram()
        Dim handlers As String = NewFolder()
        Dim opened As String = Path.Combine(handlers, "opened.txt")
        For Each target As String In {"mailto:support@fabrikam.example", "www.fabrikam.example"}
            File.WriteAllText(Path.Combine(handlers, target), "#!/bin/sh" & vbLf & "echo ""${0##*/}"" >> " & opened & vbLf)
            ' Made executable so the shell script can run.
            Process.Start("chmod", "+x """ & Path.Combine(handlers, target) & """").WaitForExit()
        Next
        Environment.SetEnvironmentVariable("PATH", handlers & ":" & Environment.GetEnvironmentVariable("PATH"))
        Open(Sub(window)
                 Dim links As LinkLabel() = {window.LinkLabel1, window.LinkLabel2, window.LinkLabel3, window.LinkLabel4, window.LinkLabel5, window.LinkLabel6, window.LinkLabel7, window.LinkLabel8}
                 For Each link As LinkLabel In links
                     ' OnLinkClicked is protected, so it is reached through CallMember, the way a
                     ' click would reach it.
                     CallMember(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
                 Next
                 ' Links 2, 3, 5 and 7 are expected to be marked visited and the others not.
                 Assert.Equal({False, True, True, False, True, False, True, False}, links.Select(Function(l) l.LinkVisited))
                 Click(window.btclose)
                 ' Close is expected to dispose the window.
                 Assert.True(window.IsDisposed)
             End Sub)
        Dim waitUntil As Date = Now.AddSeconds(10)
        ' The handlers run as separate processes, so the test waits up to ten seconds for all
        ' eight lines.
        While (Not File.Exists(opened) OrElse File.ReadAllLines(opened).Length < 8) AndAlso Now < waitUntil
            Thread.Sleep(100)
        End While
        ' Each of the two targets is expected to be opened four times, once for each of four
        ' links.
        Assert.Equal(4, File.ReadAllLines(opened).Count(Function(l) l = "mailto:support@fabrikam.example"))
        Assert.Equal(4, File.ReadAllLines(opened).Count(Function(l) l = "www.fabrikam.example"))
    End Sub
End Class
